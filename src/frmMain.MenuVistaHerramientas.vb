' Handles the main window's View, Tools, Help and source-base menu commands. Most handlers either
' open a child form or forward the command to whichever MDI child is active, choosing the target
' by comparing that child's Name string. Duplicate menu entries (the Base2 and Base3 variants)
' reuse the primary handlers by calling PerformClick on the primary menu item. The two
' send-to-base handlers share global state with the rest of the program. They clear
' texto_conceptos_enviados before a batch and display it afterwards. They also switch
' grabar_deshacer off while sending and back on, both on normal completion and in their Catch
' blocks.
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Menu Ventana
    Public Sub mnuViewSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewSiguiente.Click
        ' An active MDI child is required. With none, there is nothing to navigate and the
        ' handler returns.
        If ActiveMdiChild Is Nothing Then Exit Sub
        ' Dispatch is by the form's Name string, so renaming a child form silently routes it to
        ' the Case Else branch.
        Dim formactivo As String = ActiveMdiChild.Name

        Select Case formactivo
            Case "frmGrid2"
                frmGrid2.VerSiguiente()
            Case "frmGridM"
                frmGridM.VerSiguiente()
            Case "frmGridC"
                frmGridC.VerSiguiente()
            Case "frmLongText"
                frmLongText.VerSiguiente()
            Case "frmNotes"
                frmNotes.VerSiguiente()
            Case Else
                ' Any other active child, including frmGrid1 itself, moves the main grid to its
                ' next chapter; the grid is focused first so the move happens in the visible grid.
                frmGrid1.Focus()
                frmGrid1.VerSiguienteCapitulo()
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same dispatch table as the Next handler, but calls each form's previous-item method
    ''' instead.
    ''' </summary>
    Public Sub mnuViewAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewAnterior.Click
        If ActiveMdiChild Is Nothing Then Exit Sub
        Dim formactivo As String = ActiveMdiChild.Name

        Select Case formactivo
            Case "frmGrid2"
                frmGrid2.VerAnterior()
            Case "frmGridM"
                frmGridM.VerAnterior()
            Case "frmGridC"
                frmGridC.VerAnterior()
            Case "frmLongText"
                frmLongText.VerAnterior()
            Case "frmNotes"
                frmNotes.VerAnterior()
            Case Else
                frmGrid1.Focus()
                frmGrid1.VerAnteriorCapitulo()
        End Select
    End Sub

    Public Sub mnuViewTL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewTL.Click
        Try
            ' Both checks must pass: either frmGrid1 or frmViewBase must be open, and
            ' id_textolargo must be non-zero, since it is the concept id the long text is opened
            ' for.
            If isOpen("frmGrid1") = False And isOpen("frmViewBase") = False Then Exit Sub
            If id_textolargo = 0 Then Exit Sub

            Dim codigo_actual As String
            Dim actual_concepto As clsConcepto

            ' actual_form is not declared locally, so this assignment updates shared state. Only
            ' three form names get checks; any other active child skips them all and still reaches
            ' frmLongText.Show.
            actual_form = ActiveMdiChild.Name
            If actual_form = "frmGrid1" Then
                actual_concepto = pmt.Concepto(id_textolargo)
                codigo_actual = actual_concepto.GetDataCodigo
                If codigo_actual = "" Then Exit Sub

                ' Chapters are refused with a message unless version_super_usuario is set. In
                ' frmSpecialView, chapters are refused for every user and without a message.
                If version_super_usuario = False Then
                    If actual_concepto.esCapitulo Then
                        MessageBox.Show("No se permite introducir descripción larga para los capítulos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                ' When nothing is selected, the grid's current row is marked as selected, so at
                ' least one selected row exists when the long-text form opens.
                If frmGrid1.FlexGrid.Rows.Selected.Count = 0 Then
                    frmGrid1.FlexGrid.Rows(frmGrid1.FlexGrid.Row).Selected = True
                End If
            ElseIf actual_form = "frmSpecialView" Then
                actual_concepto = pmt.Concepto(id_textolargo)
                codigo_actual = actual_concepto.GetDataCodigo
                If codigo_actual = "" Then Exit Sub

                If actual_concepto.esCapitulo Then Exit Sub

                If frmSpecialView.FlexGrid.Rows.Selected.Count = 0 Then
                    frmSpecialView.FlexGrid.Rows(frmSpecialView.FlexGrid.Row).Selected = True
                End If
            ElseIf actual_form = "frmGrid2" Then
                ' For frmGrid2 only the empty-code check applies; chapters are not rejected here.
                codigo_actual = pmt.Concepto(id_textolargo).GetDataCodigo
                If codigo_actual = "" Then Exit Sub
            End If

            frmLongText.Show()
        Catch ex As Exception
            AddLog("frmMain.mnuViewTL_Click: " & ex.Message)
        End Try
    End Sub

    Public Sub mnuViewNotes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewNotes.Click
        ' An open long-text form is brought to the front first, and then the notes form is shown.
        If isOpen("frmLongText") Then frmLongText.BringToFront()
        frmNotes.Show()
    End Sub

    Public Sub mnuViewOpcionesAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewOpcionesAuto.Click
        CargarListado_OpcionesAuto()
    End Sub

    Public Sub mnuViewSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewSearch.Click
        tsbBuscar.PerformClick()
    End Sub

    Public Sub mnuViewPlanTiempos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewPlanTiempos.Click
        Try
            ' If ruta_grid1 is anything other than "/", the grid is returned to the root level
            ' before the chapter count is checked.
            If ruta_grid1 <> "/" Then GoTo_Inicio()

            ' A budget with no chapters stops here with a message, and the time-planning form is
            ' not opened.
            If pmt.numeroCapitulos = 0 Then
                MessageBox.Show("El presupuesto esta vacío. Introduzca los capítulos para poder configurar el plan de tiempos.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            frmTimePlanning.Show()
        Catch ex As Exception
            AddLog("frmMain.mnuViewPlanTiempos_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuViewSpecial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSpecial.Click
        frmSpecialView.Show()
    End Sub

    'Menu Herramientas
    Private Sub mnuToolsDeleteDPs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDeleteDPs.Click
        frmDeleteDesc.Show()
    End Sub

    Public Sub mnuToolsImportarBaseBC3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsImportarBaseBC3.Click
        ' Importing a BC3 base is refused while a budget is open in frmGrid1.
        If isOpen("frmGrid1") Then
            MessageBox.Show("Cierre primero el presupuesto", "NORNEDOR")
        Else
            ImportarBaseBC3()
        End If
    End Sub

    Public Sub mnuToolsAjustarPresupuesto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsAjustarPresupuesto.Click
        Try
            frmAdjust.Show()
        Catch ex As Exception
            AddLog("frmMain.mnuToolsAjustarPresupuesto_Click: " & ex.Message)
        End Try
    End Sub

    Public Sub mnuToolsMultiplicarFactor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsMultiplicarFactor.Click
        frmMultiply.Show()
    End Sub

    Public Sub mnuToolsAplicarBF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsAplicarBF.Click
        frmApplyBase.Show()
    End Sub

    Private Sub mnuToolsDeletePrecios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsDeletePrecios.Click
        Try
            pmt.EliminarPrecios()
        Catch ex As Exception
            ' The cursor is reset before the error is logged and the generic error message is
            ' shown, so a failure does not leave a busy cursor on screen.
            Me.Cursor = Cursors.Default
            AddLog("frmMain.mnuToolsDeletePrecios_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuToolsNextCert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsNextCert.Click
        ' sesion_certificada is set before the form is shown, and this handler never clears it.
        sesion_certificada = True
        frmNextCert.Show()
    End Sub


    ' Menu Ayuda
    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        Try
            ' The user guide is downloaded into the Ayuda folder under the application directory
            ' only if it is missing. It is then opened either way, and a failure in either step is
            ' logged and reported.
            If Not ExisteArchivo(My.Application.Info.DirectoryPath & "\Ayuda\" & GUIA_USUARIO) Then
                DescargarArchivo("http://www.pelvoro.es/pub/guia_usuario2017.pdf", My.Application.Info.DirectoryPath & "\Ayuda\" & GUIA_USUARIO)
            End If
            EjecutarArchivo(My.Application.Info.DirectoryPath & "\Ayuda\" & GUIA_USUARIO)
        Catch ex As Exception
            AddLog("frmMain.mnuHelpContents_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub mnuHelpActualizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpActualizar.Click
        ComprobarActualizacionesPendientes(False)
    End Sub

    Public Sub mnuHelpConsultarAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpConsultarAuto.Click
        Try
            frmInitAuto.Show()
            ' Shows the form and then clicks its query button from code, so the query runs as soon
            ' as the window appears.
            frmInitAuto.btConsultar.PerformClick()
        Catch ex As Exception
            AddLog("frmMain.mnuHelpConsultarAuto_Click: " & ex.Message)
        End Try
    End Sub

    Public Sub mnuHelpRegistroNornedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpRegistroNornedor.Click
        Run_Explorer("http://www.pelvoro.es", "", "")
    End Sub

    Private Sub mnuHelpRecover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRecover.Click
        Try
            ' The recovered copy goes in pmt.rutaAdjuntos. If "[original].pm7" already exists, the
            ' current millisecond (0 to 999) is added to the name, for example
            ' "[original-437].pm7".
            Dim archivo_recuperado As String = pmt.rutaAdjuntos & "[original].pm7"
            If ExisteArchivo(archivo_recuperado) Then archivo_recuperado = pmt.rutaAdjuntos & "[original-" & Now.Millisecond & "].pm7"

            If MessageBox.Show("A continuación se recuperará la versión del presupuesto con la que" & vbCrLf & _
                               "inició la sesión actual. Se abrirá en otra ventana grabándose en" & vbCrLf & _
                               "la misma ubicación añadiendo [original] al nombre del presupuesto.", "NORNEDOR", _
                               MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                ' These steps run only on OK. archivo_original is copied to the chosen name, and a
                ' new instance of this executable is started minimized with the /w switch and the
                ' quoted path, so the copy opens in a separate window.
                CopiarArchivo(archivo_original, archivo_recuperado)
                Shell(Application.ExecutablePath & " /w """ & archivo_recuperado & """", AppWinStyle.MinimizedFocus)
            End If
        Catch ex As Exception
            AddLog("frmMain.mnuHelpRecover_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.Show()
    End Sub

    Private Sub mnuHelpBuyNORNEDOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpBuyNORNEDOR.Click
        Run_Explorer("http://www.pelvoro.es", "", "")
    End Sub

    'Base Fuente
    Public Sub mnuBaseEditar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseEditar.Click
        ' While a budget is open in frmGrid1, the source base is edited in a second instance
        ' started with the /d switch; otherwise it is edited in this instance.
        If isOpen("frmGrid1") Then
            Shell(Application.ExecutablePath & " /d", AppWinStyle.MinimizedFocus)
        Else
            EditarBaseFuente()
        End If
    End Sub

    Public Sub mnuBase2Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase2Editar.Click
        ' The Base2 and Base3 menus reuse the primary edit and view handlers through PerformClick.
        mnuBaseEditar.PerformClick()
    End Sub

    Public Sub mnuBase3Editar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase3Editar.Click
        mnuBaseEditar.PerformClick()
    End Sub

    Public Sub mnuBaseVisualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseVisualizar.Click
        mnuViewBaseFuente.PerformClick()
    End Sub

    Public Sub mnuBase2Visualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase2Visualizar.Click
        mnuViewBaseFuente.PerformClick()
    End Sub

    Public Sub mnuBase3Visualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase3Visualizar.Click
        mnuViewBaseFuente.PerformClick()
    End Sub

    Private Sub mnuBaseEnviarSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseEnviarSeleccion.Click
        Try
            Dim codigo As String
            ' rutaA collects processed codes as "/CODE/CODE/". The slashes on both sides make
            ' Contains match whole codes only. For example, after N1 and N2 it is "/N1/N2/", so N1
            ' is skipped if selected again, while N12 is not mistaken for N1.
            Dim rutaA As String = "/"
            Dim texto_error_batch As String = ""
            Dim actual_concepto As clsConcepto
            ' The message shown at the end reads texto_conceptos_enviados, so it is cleared here
            ' to drop results from an earlier batch.
            texto_conceptos_enviados = ""

            Dim total_filas As Integer

            ' The grid of frmGrid2 is used when that form is active; in every other case,
            ' frmGrid1's grid is used.
            If ActiveMdiChild.Name = "frmGrid2" Then
                total_filas = frmGrid2.FlexGrid.Rows.Selected.Count
                If total_filas = 0 Then
                    MessageBox.Show("Seleccione primero las partidas que desee enviar a la base.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor
                ' The progress range is 100 units per selected row. With 3 selected rows it runs
                ' from 0 to 300, and the third row's send gets the sub-range 200 to 300.
                IniciarBarraProgreso(total_filas * 100)
                grabar_deshacer = False
                Dim num_envia_cpos As Integer = 0

                Dim fila As Integer
                ' Rows 2 through Count-2 are scanned, which leaves out the first two rows and the
                ' last row.
                For fila = 2 To frmGrid2.FlexGrid.Rows.Count - 2
                    If frmGrid2.FlexGrid.Rows(fila).Selected Then
                        AsignarPorcentajeProgreso(num_envia_cpos * 100)
                        codigo = frmGrid2.FlexGrid.GetDataDisplay(fila, "codigo")
                        ' Only codes starting with N that are not already in rutaA are handled.
                        ' Chapters and codes that db_pmt already holds are listed as not sent; all
                        ' other codes are sent.
                        If codigo.StartsWith("N") And Not rutaA.Contains("/" & codigo & "/") Then
                            rutaA = rutaA & codigo & "/"
                            actual_concepto = pmt.Concepto(codigo)
                            If actual_concepto.esCapitulo() Then
                                texto_error_batch = texto_error_batch & vbCrLf & codigo & ": no se pueden envíar capítulos a la base fuente"
                            Else
                                If db_pmt.ExisteConcepto(codigo) Then
                                    texto_error_batch = texto_error_batch & vbCrLf & codigo & ": ya existía el concepto en la base fuente"
                                Else
                                    pmt.EnviarConcepto_a_BaseFuente(codigo, num_envia_cpos * 100, (num_envia_cpos + 1) * 100)
                                End If

                            End If
                        ElseIf codigo.StartsWith("U") And version_super_usuario = True Then
                            rutaA = rutaA & codigo & "/"
                            pmt.AñadirConcepto_a_CapituloUnitarios(codigo)
                        End If
                        ' The counter advances for every selected row, including skipped ones, so
                        ' the progress bar moves on each row.
                        num_envia_cpos += 1
                    End If
                    ' DoEvents lets the window repaint and the progress bar update during a long
                    ' loop.
                    Application.DoEvents()
                Next fila
                AsignarPorcentajeProgreso(total_filas * 100)
            Else
                total_filas = frmGrid1.FlexGrid.Rows.Selected.Count
                If total_filas = 0 Then
                    MessageBox.Show("Seleccione primero las partidas que desee enviar a la base.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End If

                Me.Cursor = Cursors.WaitCursor
                IniciarBarraProgreso(total_filas * 100)
                grabar_deshacer = False
                Dim num_envia_cpos As Integer = 0

                Dim fila As Integer
                For fila = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                    If frmGrid1.FlexGrid.Rows(fila).Selected Then
                        AsignarPorcentajeProgreso(num_envia_cpos * 100)
                        codigo = frmGrid1.FlexGrid.GetDataDisplay(fila, "codigo")

                        If codigo.StartsWith("N") And Not rutaA.Contains("/" & codigo & "/") Then
                            rutaA = rutaA & codigo & "/"
                            actual_concepto = pmt.Concepto(codigo)
                            If actual_concepto.esCapitulo() Then
                                ' In the frmGrid1 branch, each error line is indented by two
                                ' spaces; the frmGrid2 branch does not indent them.
                                texto_error_batch = texto_error_batch & vbCrLf & "  " & codigo & ": no se pueden envíar capítulos a la base fuente"
                            Else
                                If db_pmt.ExisteConcepto(codigo) Then
                                    texto_error_batch = texto_error_batch & vbCrLf & "  " & codigo & ": ya existía el concepto en la base fuente"
                                Else
                                    pmt.EnviarConcepto_a_BaseFuente(codigo, num_envia_cpos * 100, (num_envia_cpos + 1) * 100)
                                End If
                            End If
                        End If
                        num_envia_cpos += 1
                    End If
                    Application.DoEvents()
                Next fila
                AsignarPorcentajeProgreso(total_filas * 100)
            End If

            ' Cleanup runs before any message is shown, so the early exit below also leaves undo
            ' recording on and the cursor reset.
            DesactivarBarraProgreso()
            Me.Cursor = Cursors.Default
            grabar_deshacer = True

            ' If rutaA is still "/", no selected row was an N code (or a U code in frmGrid2), so
            ' the coding advice is shown and the base tree is not reloaded.
            If rutaA = "/" Then
                MessageBox.Show("Para añadir una partida a la base, su código debe comenzar por N. " & vbCrLf & _
                                "Le recomendamos que utilize una codificación lo más parecida a PELVORO" & vbCrLf & _
                                "(por ejemplo ND02EP250 ó ND02EP250B) para que la partida se sitúe en " & vbCrLf & _
                                "un nuevo capítulo N y también en la misma subfamilia que D02EP250 " & vbCrLf & _
                                "(partida que existe en PELVORO), y así ud. las localizará más fácilmente.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If

            ' Si hay nuevas partidas, actualizar el arbol de basePrecios
            If arbol_precios_cargado Then frmViewBase.CargarBasePrecios()

            ' The not-sent list is added to the message only if at least one code was refused.
            If texto_error_batch = "" Then
                MessageBox.Show("Conceptos enviados:" & texto_conceptos_enviados, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Else
                MessageBox.Show("Conceptos enviados:" & texto_conceptos_enviados & vbCrLf & "Conceptos no enviados:" & texto_error_batch, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

        Catch ex As Exception
            AddLog("frmMain.mnuBaseEnviarSeleccion_Click: " & ex.Message)
            ' The Catch block repeats the cleanup, so a failure part-way through does not leave
            ' undo recording off, the progress bar active or the wait cursor showing.
            grabar_deshacer = True
            DesactivarBarraProgreso()
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuBase2EnviarSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase2EnviarSeleccion.Click
        mnuBaseEnviarSeleccion.PerformClick()
    End Sub

    Private Sub mnuBase3EnviarSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase3EnviarSeleccion.Click
        mnuBaseEnviarSeleccion.PerformClick()
    End Sub

    Private Sub mnuBaseEnviarTodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseEnviarTodo.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ActivarBarraProgreso()

            ' The "PMT" dataset is updated before the Conceptos table is queried directly through
            ' pmt.cnn.
            pmt.UpdateDataSet("PMT")

            texto_conceptos_enviados = ""
            grabar_deshacer = False

            Dim codigo As String
            Dim actual_concepto As clsConcepto

            ' LIKE 'N%' selects every concept whose code starts with N, in code order.
            Dim sql As String = "SELECT codigo FROM Conceptos WHERE [codigo] LIKE 'N%' ORDER BY [codigo]"
            Dim COMMAND As New Data.OleDb.OleDbCommand(sql, pmt.cnn)
            Dim ADAPTER As New Data.OleDb.OleDbDataAdapter(COMMAND)
            Dim NuevasPartidasPmtDataSet As New DataSet()

            ADAPTER.Fill(NuevasPartidasPmtDataSet, "NuevosConceptos")
            Dim NuevasPartidasDataView As DataView = New DataView(NuevasPartidasPmtDataSet.Tables("NuevosConceptos"))

            Dim num_envia_cpos As Integer = 0
            Dim i As Integer

            IniciarBarraProgreso(NuevasPartidasDataView.Count * 100)
            For i = 0 To NuevasPartidasDataView.Count - 1
                AsignarPorcentajeProgreso(i * 100)

                codigo = NuevasPartidasDataView(i)("codigo").ToString()

                actual_concepto = pmt.Concepto(codigo)
                ' Chapters, parametric concepts and codes that db_pmt already holds are skipped,
                ' and only codes actually sent add to num_envia_cpos.
                If Not actual_concepto.esCapitulo() And Not actual_concepto.esParametrico() Then
                    If Not db_pmt.ExisteConcepto(codigo) Then
                        num_envia_cpos += 1
                        ' The progress sub-range is based on the row index i, not on the number of
                        ' codes sent, so skipped rows still use up their share of the bar.
                        pmt.EnviarConcepto_a_BaseFuente(codigo, i * 100, (i + 1) * 100)
                    End If
                End If
                Application.DoEvents()
            Next
            AsignarPorcentajeProgreso(NuevasPartidasDataView.Count * 100)

            ' Si hay nuevas partidas, actualizar el arbol de basePrecios
            If arbol_precios_cargado Then frmViewBase.CargarBasePrecios()

            grabar_deshacer = True
            DesactivarBarraProgreso()
            Me.Cursor = Cursors.Default

            ' A count of zero gets an explanation of why nothing was sent; one or more sends show
            ' the list collected in texto_conceptos_enviados.
            If num_envia_cpos = 0 Then
                MessageBox.Show("No se han encontrado conceptos nuevos para enviar a la base," & vbCrLf & _
                                "compruebe que aquellos que desea enviar comienzan por 'N' y que" & vbCrLf & _
                                "no existen ya en la base de precios (en ese caso puede editar" & vbCrLf & _
                                "directamente la base fuente para modificarlos).", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf num_envia_cpos = 1 Then
                MessageBox.Show("Conceptos enviados:" & texto_conceptos_enviados, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Else
                MessageBox.Show("Conceptos enviados:" & texto_conceptos_enviados, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Catch ex As Exception
            AddLog("frmMain.mnuBaseEnviarTodo_Click: " & ex.Message)
            grabar_deshacer = True
            DesactivarBarraProgreso()
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    Private Sub mnuBase2EnviarTodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase2EnviarTodo.Click
        mnuBaseEnviarTodo.PerformClick()
    End Sub

    Private Sub mnuBase3EnviarTodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBase3EnviarTodo.Click
        mnuBaseEnviarTodo.PerformClick()
    End Sub


End Class
