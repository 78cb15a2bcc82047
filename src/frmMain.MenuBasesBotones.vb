' Holds menu, toolbar and progress-bar handlers for the main form. The largest routine copies each
' attachment row of the open budget into the concept with the same code in db_pmt. Most other
' handlers pass their click on to a menu item or open a report form. The progress bar has two
' modes, and they share ProgressBar1, tmrProgress, lblPorcentaje, txtInfo and ssBarraEstado.
' ActivarBarraProgreso starts a timer-driven animation. IniciarBarraProgreso stops that timer and
' sets a real maximum, and then AsignarPorcentajeProgreso or AsignarRelacionProgreso move the bar.
Imports System.Data.OleDb

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every row of the budget's Adjuntos table and finds the concept code for each one. If
    ''' db_pmt has a concept with that code, the attachment is added to it. Codes that were updated
    ''' and codes that were not found are gathered into two separate lists, and both lists are shown
    ''' at the end.
    ''' </summary>
    Private Sub mnuBaseEnviarAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseEnviarAA.Click
        Try
            Dim cmd As OleDbCommand
            Dim sql As String
            Dim codigo_concepto As String
            Dim Concepto As clsConcepto
            Dim dv As DataView
            Dim id_concepto As Long
            Dim id_referencia As Long

            Dim i As Integer
            Dim conceptos_enviados As String
            Dim conceptos_no_encontrados As String
            Dim archivoadjunto As String
            Dim archivo As String
            Dim titulo_archivoadjunto As String
            Dim DA As OleDbDataAdapter
            Dim DS As DataSet
            Dim num_archivos_enviados As Integer
            ' Both lists store each code wrapped in angle brackets, so a lookup matches only whole
            ' codes and not parts of longer ones.
            conceptos_no_encontrados = ""
            conceptos_enviados = ""
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' The animated bar runs while Adjuntos is being read, and IniciarBarraProgreso below
            ' replaces it with the real one.
            Me.ActivarBarraProgreso()

            pmt.UpdateDataSet("PMT")

            ' grabar_deshacer stays False for the whole batch and is set back to True both after
            ' the loop and in the Catch, so both ways out restore it.
            texto_conceptos_enviados = ""
            grabar_deshacer = False

            sql = "SELECT * FROM Adjuntos"
            cmd = New OleDbCommand(sql, pmt.cnn)
            DA = New OleDb.OleDbDataAdapter(cmd)
            DS = New DataSet
            DA.Fill(DS, "Adjuntos")
            dv = New DataView(DS.Tables("Adjuntos"))
            num_archivos_enviados = 0

            ' Each row is worth 100 steps. With 4 rows the maximum is 400, and row index 2 sets
            ' 200, which shows 50%. With no rows, IniciarBarraProgreso uses a maximum of 1 and the
            ' loop never runs.
            Me.IniciarBarraProgreso(dv.Count * 100)

            For i = 0 To dv.Count - 1
                Me.AsignarPorcentajeProgreso(i * 100)

                ' The column value converts implicitly to Long. A DBNull here throws an exception,
                ' and the Catch below ends the whole run.
                id_concepto = dv.Item(i).Item("id_concepto")
                Concepto = pmt.Concepto(id_concepto)
                codigo_concepto = Concepto.GetDataCodigo
                If Not db_pmt.ExisteConcepto(codigo_concepto) Then
                    ' With "<A12>" already in the list, a search for "<A1>" does not match, so A1
                    ' is still added as a separate entry. Each code is listed once, however many
                    ' rows refer to it.
                    If Not conceptos_no_encontrados.Contains("<" & codigo_concepto & ">") Then conceptos_no_encontrados &= "<" & codigo_concepto & ">"
                    ' The jump lands on DoEvents, so skipped rows still let the form repaint.
                    GoTo siguiente
                End If

                archivoadjunto = dv.Item(i).Item("nombre_archivo")
                titulo_archivoadjunto = dv.Item(i).Item("titulo")

                id_referencia = dv.Item(i).Item("id_referencia")

                ' A title of "#" makes the stored file name go through unchanged with the title
                ' "#", and no check is made that it exists on disk. Every other row builds a path
                ' under rutaAdjuntos. For example, id_referencia 123 and plano.pdf give
                ' rutaAdjuntos\123\plano.pdf.
                If titulo_archivoadjunto = "#" Then
                    archivo = archivoadjunto
                    db_pmt.Concepto(codigo_concepto).AñadirArchivoAdjunto(0, archivo, 0, "#", "")
                Else
                    archivo = pmt.rutaAdjuntos & "\" & CStr(id_referencia) & "\" & archivoadjunto
                    If ExisteArchivo(archivo) Then
                        db_pmt.Concepto(codigo_concepto).AñadirArchivoAdjunto(0, archivo, 0, "", "")
                    Else
                        ' A file that is missing is skipped without any message. Its concept goes
                        ' into neither list unless another row for it succeeds.
                        GoTo siguiente
                    End If
                End If
                ' The counter and the list of updated concepts move on for every row whose concept
                ' exists in the base and whose attachment was sent above.
                num_archivos_enviados += 1
                If Not conceptos_enviados.Contains("<" & codigo_concepto & ">") Then
                    conceptos_enviados &= "<" & codigo_concepto & ">"
                End If
siguiente:
                ' Pumps the message queue on every row, so the bar and the cursor repaint during a
                ' long run.
                My.Application.DoEvents()
            Next

            ' Fills the bar to its maximum of rows times 100, which shows 100%.
            Me.AsignarPorcentajeProgreso(dv.Count * 100)
            ' The price-base view is reloaded only when it has already been loaded, so it shows
            ' the attachments just added.
            If arbol_precios_cargado Then frmViewBase.CargarBasePrecios()


            grabar_deshacer = True
            DesactivarBarraProgreso()
            Cursor = System.Windows.Forms.Cursors.Default
            If num_archivos_enviados = 0 Then
                MessageBox.Show("No se han encontrado archivos adjuntos para enviar a la base.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                ' The brackets are turned into spaces before display, so "<A1><B2>" appears as "
                ' A1  B2 ".
                conceptos_enviados = conceptos_enviados.Replace("<", " ").Replace(">", " ")
                conceptos_no_encontrados = conceptos_no_encontrados.Replace("<", " ").Replace(">", " ")
                MessageBox.Show("Conceptos actualizados:" & conceptos_enviados & "" & vbCrLf & "" & _
                                 "Conceptos no encontrados:" & conceptos_no_encontrados & "", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Rows handled before the exception stay sent. This path restores the flag, the bar
            ' and the cursor, and shows only a generic message, while the detail goes to the log.
            AddLog("frmMain.mnuBaseEnviarAA_Click: " & ex.Message)
            grabar_deshacer = True
            Me.DesactivarBarraProgreso()
            Cursor = System.Windows.Forms.Cursors.Default
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' The Base2 and Base3 entries run the Base handler through PerformClick, so all three menus
    ''' share one code path.
    ''' </summary>
    Private Sub mnuBase2EnviarAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase2EnviarAA.Click
        mnuBaseEnviarAA.PerformClick()
    End Sub

    Private Sub mnuBase3EnviarAA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase3EnviarAA.Click
        mnuBaseEnviarAA.PerformClick()

    End Sub

    ''' <summary>
    ''' The Base2 and Base3 configuration items below pass their click on to this one.
    ''' </summary>
    Private Sub mnuBaseConfigurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseConfigurar.Click
        frmConfigBase.Show()

    End Sub

    Private Sub mnuBase2Configurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase2Configurar.Click
        mnuBaseConfigurar.PerformClick()
    End Sub

    Private Sub mnuBase3Configurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase3Configurar.Click
        mnuBaseConfigurar.PerformClick()
    End Sub

    Private Sub btNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNuevo.Click
        ' Hiding the button and showing it again, before acting, happens only in the Nuevo, Abrir,
        ' Deshacer and Rehacer handlers and in no other toolbar handler.
        tsbNuevo.Visible = False
        tsbNuevo.Visible = True
        frmNew.Show()

    End Sub

    Private Sub tsbAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAbrir.Click
        tsbAbrir.Visible = False
        tsbAbrir.Visible = True
        mnuFileOpen.PerformClick()
    End Sub

    Private Sub tsbDeshacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDeshacer.Click
        tsbDeshacer.Visible = False
        tsbDeshacer.Visible = True
        mnuEditUndo.PerformClick()

    End Sub

    Private Sub tsbRehacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRehacer.Click
        tsbRehacer.Visible = False
        tsbRehacer.Visible = True
        mnuEditRedo.PerformClick()
    End Sub

    Private Sub tsbCortar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCortar.Click
        mnuEditCut.PerformClick()
    End Sub

    Private Sub tsbCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCopiar.Click
        mnuEditCopy.PerformClick()

    End Sub

    Private Sub tsbPegar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPegar.Click
        mnuEditPaste.PerformClick()
    End Sub

    Private Sub tsbBajar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBajar.Click
        mnuViewBajar.PerformClick()

    End Sub

    Private Sub tsbSubir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSubir.Click
        mnuViewSubir.PerformClick()

    End Sub

    Private Sub tsbSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSiguiente.Click
        mnuViewSiguiente.PerformClick()
    End Sub

    Private Sub tsbAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAnterior.Click
        mnuViewAnterior.PerformClick()
    End Sub

    Private Sub tsbInsertarFila_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbInsertarFila.Click
        mnuEditInsert.PerformClick()
    End Sub

    ''' <summary>
    ''' ButtonClick fires for the button part of a split button and not for its drop-down. Both base
    ''' buttons open the same view.
    ''' </summary>
    Private Sub tsbBase_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBase.ButtonClick
        mnuViewBaseFuente.PerformClick()

    End Sub

    Private Sub tsbBase2_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBase2.ButtonClick
        mnuViewBaseFuente.PerformClick()

    End Sub

    Private Sub mnuListadoMDMC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoMDMC.Click
        frmReportMDMC.Show()
    End Sub

    Private Sub mnuListadoRM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoRM.Click
        ' frmReportRM serves two listings, and this flag tells it which one to build. The flag
        ' must be set before Show.
        listado_conjunto = False
        frmReportRM.Show()

    End Sub

    Private Sub mnuListadoLC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoLC.Click
        listado_conjunto = True
        frmReportRM.Show()

    End Sub

    Private Sub mnuListadoNTCI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoNTCI.Click
        frmReportNTCI.Show()

    End Sub

    Private Sub mnuListadoCDCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoCDCC.Click
        frmReportCDCC.Show()

    End Sub


    Private Sub mnuListadoRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoRC.Click
        frmReportRC.Show()

    End Sub

    Private Sub mnuListadoFC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoFC.Click
        frmReportFC.Show()

    End Sub

    Private Sub mnuListadoPC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoPC.Click
        frmReportPC.Show()

    End Sub

    Private Sub mnuListadoRP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoRP.Click
        frmReportRP.Show()

    End Sub

    Private Sub mnuListadoCT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoCT.Click
        frmReportCT.Show()

    End Sub

    Private Sub mnuListadoDU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoDU.Click
        frmReportDU.Show()

    End Sub

    Private Sub mnuListadoDA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoDA.Click
        frmReportDA.Show()

    End Sub

    Private Sub mnuListadoDD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoDD.Click
        frmReportDD.Show()

    End Sub


    Private Sub mnuListadoPT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoPT.Click
        ' This listing item opens the time-planning form instead of a report form.
        frmTimePlanning.Show()

    End Sub

    Private Sub mnuListadoUC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoUC.Click
        frmReportUC.Show()

    End Sub

    Private Sub mnuListadoLO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoLO.Click
        frmReportLO.Show()

    End Sub

    Private Sub mnuListadoLI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoLI.Click
        frmReportLI.Show()

    End Sub

    Private Sub mnuListadoIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoIP.Click
        frmReportIP.Show()
    End Sub


    Private Sub mnuListadoCPCT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoCPCT.Click
        frmReportCPCT.Show()

    End Sub

    Private Sub mnuListadoCO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoCO.Click
        frmReportCO.Show()

    End Sub

    Private Sub mnuListadoAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListadoAP.Click
        frmReportAP.Show()

    End Sub

    Private Sub tsbVerPlanTiempos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbVerPlanTiempos.Click
        mnuViewPlanTiempos.PerformClick()

    End Sub

    Private Sub tsbAyuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAyuda.Click
        mnuHelpContents.PerformClick()
    End Sub

    Private Sub tsbBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBuscar.Click
        mnuEditSearch.PerformClick()
    End Sub

    ''' <summary>
    ''' While the timer is enabled, the value steps from 0 to 99 and wraps back to 0, which gives a
    ''' moving bar with no real total. The Catch logs any failure to set the value.
    ''' </summary>
    Private Sub tmrProgress_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrProgress.Tick
        Try
            ProgressBar1.Value = (ProgressBar1.Value + 1) Mod 100
            ProgressBar1.Refresh()
        Catch ex As Exception
            AddLog("frmMain.tmrProgress_Tick: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the recent-file paths from the registry into archivos_recientes and into the matching
    ''' menu items. A slot with no stored path is set to "" in the array, but its menu item keeps
    ''' whatever visibility and text it already had.
    ''' </summary>
    Public Sub LeerArchivosRecientes()
        Dim texto As String
        Try
            If version_desarrolladores Then
                ' GetSetting reads the Visual Basic registry area for the application "NORNEDOR",
                ' section "RecenFiles", and returns "" for a missing key. The developer edition
                ' keeps its own four entries, des0 to des3, apart from the ten used by other
                ' editions.
                texto = GetSetting("NORNEDOR", "RecenFiles", "des0", "")
                ' Developer-edition items get no tooltip, however long the path is, and slots 4 to
                ' 9 are left untouched.
                If texto <> "" Then
                    mnuFileRecent0.Visible = True
                    archivos_recientes(0) = texto
                    mnuFileRecent0.Text = texto
                Else
                    archivos_recientes(0) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "des1", "")
                If texto <> "" Then
                    mnuFileRecent1.Visible = True
                    archivos_recientes(1) = texto
                    mnuFileRecent1.Text = texto
                Else
                    archivos_recientes(1) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "des2", "")
                If texto <> "" Then
                    mnuFileRecent2.Visible = True
                    archivos_recientes(2) = texto
                    mnuFileRecent2.Text = texto
                Else
                    archivos_recientes(2) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "des3", "")
                If texto <> "" Then
                    mnuFileRecent3.Visible = True
                    archivos_recientes(3) = texto
                    mnuFileRecent3.Text = texto
                Else
                    archivos_recientes(3) = ""

                End If
            Else
                texto = GetSetting("NORNEDOR", "RecenFiles", "0", "")
                If texto <> "" Then
                    mnuFileRecent0.Visible = True
                    archivos_recientes(0) = texto
                    ' Only paths longer than 40 characters get their full text as a tooltip. A
                    ' shorter path keeps whatever tooltip the item already had.
                    If texto.Length > 40 Then mnuFileRecent0.ToolTipText = texto
                    mnuFileRecent0.Text = texto
                Else
                    archivos_recientes(0) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "1", "")
                If texto <> "" Then
                    mnuFileRecent1.Visible = True
                    archivos_recientes(1) = texto
                    If texto.Length > 40 Then mnuFileRecent1.ToolTipText = texto
                    mnuFileRecent1.Text = texto
                Else
                    archivos_recientes(1) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "2", "")
                If texto <> "" Then
                    mnuFileRecent2.Visible = True
                    archivos_recientes(2) = texto
                    If texto.Length > 40 Then mnuFileRecent2.ToolTipText = texto
                    mnuFileRecent2.Text = texto
                Else
                    archivos_recientes(2) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "3", "")
                If texto <> "" Then
                    mnuFileRecent3.Visible = True
                    archivos_recientes(3) = texto
                    If texto.Length > 40 Then mnuFileRecent3.ToolTipText = texto
                    mnuFileRecent3.Text = texto
                Else
                    archivos_recientes(3) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "4", "")
                If texto <> "" Then
                    mnuFileRecent4.Visible = True
                    archivos_recientes(4) = texto
                    If texto.Length > 40 Then mnuFileRecent4.ToolTipText = texto
                    mnuFileRecent4.Text = texto
                Else
                    archivos_recientes(4) = ""

                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "5", "")
                If texto <> "" Then
                    mnuFileRecent5.Visible = True
                    archivos_recientes(5) = texto
                    If texto.Length > 40 Then mnuFileRecent5.ToolTipText = texto
                    mnuFileRecent5.Text = texto
                Else
                    archivos_recientes(5) = ""
                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "6", "")
                If texto <> "" Then
                    mnuFileRecent6.Visible = True
                    archivos_recientes(6) = texto
                    If texto.Length > 40 Then mnuFileRecent6.ToolTipText = texto
                    mnuFileRecent6.Text = texto
                Else
                    archivos_recientes(6) = ""
                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "7", "")
                If texto <> "" Then
                    mnuFileRecent7.Visible = True
                    archivos_recientes(7) = texto
                    If texto.Length > 40 Then mnuFileRecent7.ToolTipText = texto
                    mnuFileRecent7.Text = texto
                Else
                    archivos_recientes(7) = ""
                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "8", "")
                If texto <> "" Then
                    mnuFileRecent8.Visible = True
                    archivos_recientes(8) = texto
                    If texto.Length > 40 Then mnuFileRecent8.ToolTipText = texto
                    mnuFileRecent8.Text = texto
                Else
                    archivos_recientes(8) = ""
                End If
                texto = GetSetting("NORNEDOR", "RecenFiles", "9", "")
                If texto <> "" Then
                    mnuFileRecent9.Visible = True
                    archivos_recientes(9) = texto
                    If texto.Length > 40 Then mnuFileRecent9.ToolTipText = texto
                    mnuFileRecent9.Text = texto
                Else
                    archivos_recientes(9) = ""

                End If
            End If
        Catch ex As Exception
            AddLog("frmMain.LeerArchivosRecientes: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets which menus are visible for the edition flags, then disables every command that needs a
    ''' document. The edition blocks run in order, so a later block wins: with both super-user and
    ''' developer flags set, the label reads "Versión Desarrolladores". mnuDALRODEX is hidden by the
    ''' non-super-user branch and shown again by the developer block.
    ''' </summary>
    Public Sub InicializarMenusBotones()
        Try

            lblVersion.Visible = False
            If version_super_usuario Then
                Me.mnuEditSpecialPaste.Visible = True
                Me.mnuDALRODEX.Visible = True
                lblVersion.Visible = True
                lblVersion.Text = "Versión PREMIUM"
                lblVersion.Top = 5
                ' The label is placed from the right edge. The offsets of 135, 160 and 150 match
                ' the different lengths of the three label texts.
                lblVersion.Left = Me.Width - 135

            Else
                Me.mnuEditSpecialPaste.Visible = False
                Me.mnuViewColsTA.Visible = False
                Me.mnuDALRODEX.Visible = False
            End If

            If version_desarrolladores Then
                lblVersion.Visible = True
                lblVersion.Text = "Versión Desarrolladores"
                lblVersion.Top = 5
                lblVersion.Left = Me.Width - 160
                Me.mnuDALRODEX.Visible = True
            End If
            If version_estudiantes Then
                lblVersion.Visible = True
                lblVersion.Text = "Versión Demostrativa"
                lblVersion.Top = 5
                lblVersion.Left = Me.Width - 150
                Me.mnuHelpBuyNORNEDOR.Visible = True
                Me.mnuHelpActualizar.Visible = False
            End If

            ' These items are disabled whatever the edition is, so the edition blocks above only
            ' affect visibility, never enabled state.
            mnuFileClose.Enabled = False
            mnuFileRename.Enabled = False
            mnuFileSaveAs.Enabled = False
            mnuFileGenerarBC3.Enabled = False
            mnuFileGenerarADs.Enabled = False
            mnuFileConfigPresupuesto.Enabled = False
            mnuFilePrint.Enabled = False

            mnuEditUndo.Enabled = False
            mnuEditRedo.Enabled = False
            mnuEditInsert.Enabled = False
            mnuEditCopyUp.Enabled = False
            mnuEditCut.Enabled = False
            mnuEditCopy.Enabled = False
            mnuEditPaste.Enabled = False
            mnuEditDelete.Enabled = False
            mnuEditMoveTo.Enabled = False
            mnuEditSelectAll.Enabled = False
            mnuEditSpecialPaste.Enabled = False
            mnuEditSearch.Enabled = False
            mnuEditReplace.Enabled = False
            mnuEditGoTo.Enabled = False

            mnuImprimir.Enabled = False

            mnuViewSubir.Enabled = False
            mnuViewBajar.Enabled = False
            mnuViewAnterior.Enabled = False
            mnuViewSiguiente.Enabled = False

            mnuViewTL.Enabled = False
            mnuViewNotes.Enabled = False
            mnuViewPlanTiempos.Enabled = False
            mnuViewColsTipo.Enabled = False
            mnuViewColsReal.Enabled = False
            mnuViewColsCert.Enabled = False
            mnuViewColsTA.Enabled = False
            mnuViewArchivosAdjuntos.Enabled = False
            mnuViewRejillaM.Enabled = False
            mnuViewRejilla2.Enabled = False
            mnuViewRejillaC.Enabled = False
            mnuViewFilasVacias.Enabled = False
            mnuViewSpecial.Enabled = False

            mnuToolsAjustarPresupuesto.Enabled = False
            mnuToolsAplicarBF.Enabled = False
            mnuToolsMultiplicarFactor.Enabled = False
            mnuToolsTransform.Enabled = False
            mnuToolsDeleteCant.Enabled = False
            mnuToolsDeleteDPs.Enabled = False
            mnuToolsDeletePrecios.Enabled = False
            mnuToolsNextCert.Enabled = False

            mnuBaseEnviarSeleccion.Enabled = False
            mnuBaseEnviarTodo.Enabled = False
            mnuBaseEnviarAA.Enabled = False
            mnuBase2EnviarSeleccion.Enabled = False
            mnuBase2EnviarTodo.Enabled = False
            mnuBase2EnviarAA.Enabled = False
            mnuBase3EnviarSeleccion.Enabled = False
            mnuBase3EnviarTodo.Enabled = False
            mnuBase3EnviarAA.Enabled = False

            mnuHelpRecover.Enabled = False

            mnuDALRODEX_ComprobarIntegridadPresupuesto.Enabled = False
            mnuDALRODEX_ProbarPresupuesto.Enabled = False
            mnuDALRODEX_VerPartidas.Enabled = False
            mnuDALRODEX_CrearIndices.Enabled = False
            mnuDALRODEX_ExportarListados.Enabled = False

            tsbImprimir.Enabled = False
            tsbCortar.Enabled = False
            tsbCopiar.Enabled = False
            tsbPegar.Enabled = False
            tsbGuardar.Enabled = False
            tsbDeshacer.Enabled = False
            tsbRehacer.Enabled = False

            tsbSubir.Enabled = False
            tsbBajar.Enabled = False
            tsbAnterior.Enabled = False
            tsbSiguiente.Enabled = False
            tsbInsertarFila.Enabled = False
            tsbVerPlanTiempos.Enabled = False
            tbBusqueda.Enabled = False
            tsbBuscar.Enabled = False

        Catch ex As Exception
            AddLog("frmMain.InicializarMenusBotones: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows "codigo: texto" in the status label, wrapped at spaces into up to three lines of about
    ''' longitud characters. An empty texto clears the label, whatever codigo holds.
    ''' </summary>
    Public Sub ActualizarBarraEstado(ByVal codigo As String, ByVal texto As String)
        Dim longitud As Integer
        Dim pos As Integer
        Dim texto_a_mostrar As String
        Dim texto_a_mostrar2 As String
        Dim texto_a_mostrar3 As String
        Try
            If windows_vista Then
                ' Both branches end with longitud equal to Width/6, rounded to an Integer, so a
                ' form 1200 pixels wide gives 200 characters per line.
                longitud = Me.Width / 6
            Else
                longitud = 200
                longitud = Me.Width / 6
            End If
            If texto = "" Then
                texto_a_mostrar = ""
            Else
                If codigo = "" Then
                    texto_a_mostrar = texto
                Else
                    texto_a_mostrar = codigo & ": " & texto
                End If
            End If

            pos = texto_a_mostrar.IndexOf(vbCrLf)

            If texto_a_mostrar.Length > longitud Then
                ' Reversing the first longitud characters turns "distance of the last space from
                ' the end" into an IndexOf result. With longitud 10 and "abcd efghij klm", the cut
                ' falls at 10 - 5 = 5, giving "abcd " and "efghij klm". With no space at all,
                ' IndexOf returns -1, so the first line takes longitud + 1 characters.
                pos = StrReverse(texto_a_mostrar.Substring(0, longitud)).IndexOf(" ")
                texto_a_mostrar2 = texto_a_mostrar.Substring(longitud - pos)
                texto_a_mostrar = texto_a_mostrar.Substring(0, longitud - pos)
                If texto_a_mostrar2.Length > longitud Then
                    pos = StrReverse(texto_a_mostrar2.Substring(0, longitud)).IndexOf(" ")
                    ' Whatever is left after the second cut becomes the third line, with no
                    ' further wrapping or trimming.
                    texto_a_mostrar3 = texto_a_mostrar2.Substring(longitud - pos)
                    texto_a_mostrar2 = texto_a_mostrar2.Substring(0, longitud - pos)
                    Me.tStatusLabel1.Text = texto_a_mostrar & vbCrLf & texto_a_mostrar2 & vbCrLf & texto_a_mostrar3
                Else
                    Me.tStatusLabel1.Text = texto_a_mostrar & vbCrLf & texto_a_mostrar2
                End If
            Else
                Me.tStatusLabel1.Text = texto_a_mostrar
            End If
        Catch ex As Exception
            AddLog("frmMain.ActualizarBarraEstado: " & ex.Message)
        End Try
    End Sub

    Private Sub tStatusLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tStatusLabel1.Click
        Try
            ' Calls the handler directly instead of using PerformClick, so it runs whatever state
            ' mnuViewTL is in.
            mnuViewTL_Click(mnuViewTL, New System.EventArgs)
        Catch ex As Exception
            AddLog("frmMain.tStatusLabel1_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the animated mode. The bar and txtInfo are placed from the current form height, the
    ''' status strip is hidden and its label disabled, and tmrProgress drives the value. The
    ''' percentage label is not shown in this mode.
    ''' </summary>
    Public Sub ActivarBarraProgreso()
        Try
            ProgressBar1.Top = Me.Height - 70
            ProgressBar1.Left = 8
            txtInfo.Top = Me.Height - 55
            txtInfo.Left = 10
            tStatusLabel1.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            tmrProgress.Enabled = True
            ssBarraEstado.Visible = False
        Catch ex As Exception
            AddLog("frmMain.ActivarBarraProgreso: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Switches to the counted mode with maximum total. Turning tmrProgress off stops the animation
    ''' from overwriting the values set by the Asignar methods.
    ''' </summary>
    Public Sub IniciarBarraProgreso(ByVal total As Integer)
        Try
            ProgressBar1.Top = Me.Height - 70
            ProgressBar1.Left = 8
            lblPorcentaje.Top = Me.Height - 67
            lblPorcentaje.Left = 200
            txtInfo.Top = Me.Height - 55
            txtInfo.Left = 10
            txtInfo.Text = ""
            ssBarraEstado.Visible = False
            tStatusLabel1.Enabled = False
            tmrProgress.Enabled = False
            ' A total of 0 becomes a maximum of 1, which keeps the percentage calculation in
            ' AsignarPorcentajeProgreso from dividing by zero.
            If total = 0 Then
                ProgressBar1.Maximum = 1
            Else
                ProgressBar1.Maximum = total
            End If
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            lblPorcentaje.Text = "0%"
            lblPorcentaje.Visible = True
            ' DoEvents lets the bar and "0%" paint before the caller starts its work.
            My.Application.DoEvents()
        Catch ex As Exception
            AddLog("frmMain.IniciarBarraProgreso: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows progress as a count, such as "3 / 10". The bar is moved on every call so it follows
    ''' the current form height.
    ''' </summary>
    Public Sub AsignarRelacionProgreso(ByVal valor As Integer)
        Try
            ProgressBar1.Top = Me.Height - 70
            txtInfo.Top = Me.Height - 55
            ' A value outside the bar's range is ignored without any error, and the bar and label
            ' keep their last values.
            If valor < ProgressBar1.Minimum Or valor > ProgressBar1.Maximum Then Exit Sub
            ProgressBar1.Value = valor
            lblPorcentaje.Text = valor & " / " & ProgressBar1.Maximum
            My.Application.DoEvents()
        Catch ex As Exception
            AddLog("frmMain.AsignarRelacionProgreso: " & ex.Message)
        End Try
    End Sub

    Public Sub AsignarPorcentajeProgreso(ByVal valor As Integer)
        Try
            ProgressBar1.Top = Me.Height - 70
            txtInfo.Top = Me.Height - 55
            ' Values outside the range are dropped here too, before the percentage is worked out.
            If valor < ProgressBar1.Minimum Or valor > ProgressBar1.Maximum Then Exit Sub
            ProgressBar1.Value = valor
            ' The percentage is valor * 100 / Maximum, rounded by CInt. For example, 200 of 400
            ' shows 50%, and 1 of 8 gives 12.5, which CInt rounds to the even value 12.
            lblPorcentaje.Text = CInt((valor * 100) / ProgressBar1.Maximum) & "%"
            My.Application.DoEvents()
        Catch ex As Exception
            AddLog("frmMain.AsignarPorcentajeProgreso: " & ex.Message)
        End Try
    End Sub


End Class
