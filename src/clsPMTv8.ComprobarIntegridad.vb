' Checks a whole budget stored in the OleDb database and this class's datasets, in successive
' passes over concepts, Descomposiciones rows, measurement lines, certification lines and
' parent/child links. Each problem is logged through AddLogIntegridadPresupuesto and counted, a
' Boolean flag records each kind of problem, and two slash-delimited strings collect the idx
' values involved. Once the passes finish, the user is asked about each flagged kind of problem in
' turn, and the matching Corregir or Recuperar routine receives those strings. The environment is
' disabled at the start, and every exit path restores the cursor and calls ActivarEntorno. Most
' findings wait for the user's choice, but a wrong "uso" count is overwritten during the check and
' empty-code concepts with no parent are deleted at once.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb

Imports BrateTo.modTools
Imports BrateTo.modVarTypes
Imports BrateTo.modFileManager
Imports BrateTo.modGoTo

Imports ADODB
Imports ADOX

'##############################################################################################################################################################################################33
Partial Public Class clsPMTv8


    ''' <summary>
    ''' The passes run in a fixed order: concepts, amounts per Descomposiciones row, measurement
    ''' lines, certification lines, then parent/child links. Two database conditions stop the method
    ''' partway with an error box: lines with idx 0, or a row whose parent is its own child.
    ''' Problems found before those exits are neither reported nor offered for repair.
    ''' </summary>
    Public Sub ComprobarIntegridadPresupuesto()
        'Comprueba la integridad de todo el presupuesto

        Dim precision_coma_flotante As Decimal

        Dim cmd As OleDb.OleDbCommand 'consultas de ADO.NET

        ' This one DataView is rebuilt for every pass, so it holds concept ids, Descomposiciones
        ' ids or line partidas depending on the stage.
        Dim idx_conceptos As DataView

        Dim idx_concepto As Long

        Dim c, d As Integer

        Dim codigo As String

        Dim concepto_actual, hijo, padre As clsConcepto
        Dim descomp As clsDescomposicion

        Dim idx_partida As Long
        ' Each flag marks one category of problem and later decides whether its repair question is
        ' shown; the counter below decides whether any report or question appears at all.
        Dim log_errores As Boolean = False 'control de error de sumas en capítulos
        Dim log_errores_meds As Boolean = False
        Dim log_errores_certs As Boolean = False
        Dim log_partidas_perdidas As Boolean = False
        Dim log_mediciones_perdidas As Boolean = False
        Dim log_falta_concepto As Boolean = False
        Dim log_certificaciones_perdidas As Boolean = False
        Dim log_falta_texto As Boolean = False
        Dim log_estructura_ciclica As Boolean = False
        Dim log_errores_it As Boolean = False
        Dim log_errores_ic As Boolean = False

        ' Cursor and environment are put back before every Exit Sub below, including the early
        ' aborts.
        frmMain.Cursor = Cursors.WaitCursor
        DesactivarEntorno()

        'Eliminar archivo de soporte on presumibles errores
        EliminarArchivo(Me.rutaOriginal & ".inf")

        Dim idx_hijo, idx_padre, idx_descomp As Long

        Dim imp_1, imp_2, imp_3 As Decimal

        Dim errores_encontrados As Integer = 0

        ' Starts as "/" and gets each flagged concept idx plus "/" appended, so flags on concepts
        ' 12 and 40 give "/12/40/". A concept failing two checks appears twice, as "/12/12/". Only
        ' CorregirDescomposiciones receives this string.
        Dim idx_padre_partidas_perdidas As String = "/"
        ' Collects Descomposiciones row ids flagged by the amount, measurement and certification
        ' passes in the same "/id/" form. All four of those repair calls get this shared string,
        ' so each also receives ids flagged by the other passes.
        Dim idx_padre_partidas_perdidas2 As String = "/"

        ' Reused as the current Descomposiciones row (a parent/child link with its quantities and
        ' amounts) in every pass.
        Dim c1 As clsPartida
        Dim cantidad_a_corregir As Decimal

        GoTo_Inicio()

        'conceptos
        log_errores = False

        ' All concept ids are read into a separate DataSet first, so the loop walks a fixed list
        ' even while concepts are deleted or the class datasets are cleared inside it.
        cmd = New OleDb.OleDbCommand("SELECT idx FROM Conceptos", cnn)

        Dim ada As New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        ada.Fill(ds, "Conceptos")
        idx_conceptos = New DataView(ds.Tables("Conceptos"))

        ' The bar is sized to the row count, advanced with the loop index, and set to the full
        ' count after the loop.
        frmMain.IniciarBarraProgreso(idx_conceptos.Count)

        For c = 0 To idx_conceptos.Count - 1
            frmMain.AsignarPorcentajeProgreso(c)
            idx_concepto = idx_conceptos.Item(c).Item("idx")

            concepto_actual = Concepto(idx_concepto)
            codigo = concepto_actual.GetDataCodigo

            Dim texto_corto As String = concepto_actual.GetDataTextoCorto
            Dim texto_largo As String = concepto_actual.GetDataTextoLargo

            frmMain.txtInfo.Text = "Comprobando conceptos... " & codigo

            ' Counts how many Descomposiciones rows have this concept as child, which is how many
            ' times it is used. The stored "uso" value is compared against this count further
            ' down. The id is concatenated as a number, so no quoting is needed.
            cmd = New OleDb.OleDbCommand("SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & idx_concepto, cnn)

            Dim total_apariciones As Integer = cmd.ExecuteScalar
            descomp = concepto_actual.Descomposicion

            ' Structure and sum checks apply only to concepts that have a parent and at least one
            ' child. Concepts with no parent, and leaf concepts, skip this block.
            If (total_apariciones > 0) And (descomp.numeroHijos > 0) Then

                'comprobar orden
                If Not (descomp.esCorrectaPosicionalmente) Then
                    idx_padre_partidas_perdidas = idx_padre_partidas_perdidas & idx_concepto & "/"
                    AddLogIntegridadPresupuesto("Orden incorrecto en descomposición: " & codigo)
                    log_errores = True
                    errores_encontrados = errores_encontrados + 1
                End If

                'comprobar descomposición
                If Not (descomp.esCorrecta) Then
                    idx_padre_partidas_perdidas = idx_padre_partidas_perdidas & idx_concepto & "/"
                    AddLogIntegridadPresupuesto("Descomposición incorrecta: " & codigo)
                    log_errores = True
                    errores_encontrados = errores_encontrados + 1
                End If

                ' For chapters the stored amounts come from the first Descomposiciones row where
                ' the chapter is the child; total_apariciones > 0 guarantees such a row exists.
                ' The checks are nested, so imp_tipo is compared only when imp_real matches, and
                ' imp_cert only when both match. This gives at most one sum error per chapter.
                If (concepto_actual.esCapitulo) Then
                    'comprobar importe real, tipo y certificado
                    cmd = New OleDb.OleDbCommand("SELECT imp_real FROM Descomposiciones WHERE [hijo]=" & idx_concepto, cnn)
                    If (TDec(cmd.ExecuteScalar.ToString) <> descomp.GetSumaReal) Then
                        idx_padre_partidas_perdidas = idx_padre_partidas_perdidas & idx_concepto & "/"
                        AddLogIntegridadPresupuesto("Error en la suma del importe real: " & codigo)
                        log_errores = True
                        errores_encontrados = errores_encontrados + 1
                    Else
                        cmd = New OleDb.OleDbCommand("SELECT imp_tipo FROM Descomposiciones WHERE [hijo]=" & idx_concepto, cnn)
                        If (TDec(cmd.ExecuteScalar.ToString) <> descomp.GetSumaTipo) Then
                            idx_padre_partidas_perdidas = idx_padre_partidas_perdidas & idx_concepto & "/"
                            AddLogIntegridadPresupuesto("Error en la suma del importe tipo: " & codigo)
                            log_errores = True
                            errores_encontrados = errores_encontrados + 1
                        Else
                            cmd = New OleDb.OleDbCommand("SELECT imp_cert FROM Descomposiciones WHERE [hijo]=" & idx_concepto, cnn)
                            If (TDec(cmd.ExecuteScalar.ToString) <> descomp.GetSumaCertificado) Then
                                idx_padre_partidas_perdidas = idx_padre_partidas_perdidas & idx_concepto & "/"
                                AddLogIntegridadPresupuesto("Error en la suma del importe certificado: " & codigo)
                                log_errores = True
                                errores_encontrados = errores_encontrados + 1
                            End If
                        End If
                    End If
                Else
                    ' A non-chapter concept's price must equal the real sum of its decomposition.
                    ' For example, a price of 10.50 with children summing to 10.49 is logged and
                    ' its idx added to the list.
                    Dim pr As Decimal = concepto_actual.GetDataPrecio
                    If (pr <> descomp.GetSumaReal) Then
                        idx_padre_partidas_perdidas = idx_padre_partidas_perdidas & idx_concepto & "/"
                        AddLogIntegridadPresupuesto("El precio no coincide con su descomposición: " & codigo)
                        log_errores = True
                        errores_encontrados = errores_encontrados + 1
                    End If
                End If

            End If

            ' Apostrophes in either text are counted here; log_falta_texto later offers
            ' CorregirTextos.
            If (texto_corto.Contains("'")) Or (texto_largo.Contains("'")) Then
                log_falta_texto = True
                errores_encontrados = errores_encontrados + 1
                AddLogIntegridadPresupuesto("El texto del concepto lleva un caracter no válido ('): " & codigo)
            End If


            'numero de apariciones (uso)
            If (total_apariciones = 0) Then
                If (codigo = "") Then
                    'Emborrar la entrada
                    concepto_actual.Eliminar()
                Else
                    concepto_actual.SetDataInteger("uso", 0)

                    AddLogIntegridadPresupuesto("Partida pérdida (sin padre): " & codigo)
                    log_partidas_perdidas = True
                    errores_encontrados = errores_encontrados + 1
                End If
            Else
                ' A wrong usage count is corrected on the spot, without asking. For example, a
                ' stored "uso" of 2 with 3 parent rows becomes 3 and is logged with "(corregido)".
                If (total_apariciones <> concepto_actual.GetDataInteger("uso")) Then
                    AddLogIntegridadPresupuesto("Error en el número de apariciones (uso): " & codigo & " (corregido)")
                    concepto_actual.SetDataInteger("uso", total_apariciones)
                    log_estructura_ciclica = True
                    errores_encontrados = errores_encontrados + 1
                End If
            End If

            ' Runs only in developer mode. Each child link's cant_tipo must not change when
            ' rounded to 4 places, so 1.23456 is reported and 1.2346 is not. Non-chapter concepts
            ' whose code has no "@" must also exist in db_pmt. These findings add to the count but
            ' set no flag, so no repair is offered for them.
            If version_desarrolladores Then
                For d = 0 To descomp.numeroHijos - 1
                    ' Each row of the decomposition's view carries the Descomposiciones idx of one
                    ' child link.
                    idx_partida = descomp.data_view.Item(d).Item("idx")
                    c1 = Me.Partida(idx_partida)
                    cantidad_a_corregir = c1.GetDataDecimal("cant_tipo")
                    If (cantidad_a_corregir <> RoundDec(cantidad_a_corregir, 4)) Then
                        AddLogIntegridadPresupuesto("Demasiados decimales: " & codigo)
                        errores_encontrados = errores_encontrados + 1
                    End If
                Next

                If (Not concepto_actual.esCapitulo) And (Not codigo.Contains("@")) Then
                    If Not db_pmt.ExisteConcepto(codigo) Then
                        AddLogIntegridadPresupuesto("Partida no encontrada en la base: " & codigo)
                        errores_encontrados = errores_encontrados + 1
                    End If
                End If
            End If

            ' Pending concept changes, such as the "uso" updates above, are written back and the
            ' dataset is emptied on every iteration, so it does not accumulate across the loop.
            ' DoEvents lets the form repaint the progress.
            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")
            My.Application.DoEvents()
        Next

        frmMain.AsignarPorcentajeProgreso(idx_conceptos.Count)


        frmMain.txtInfo.Text = "Comprobando importes... "

        ' Second pass: every Descomposiciones row, checked for its stored amounts.
        cmd = New OleDb.OleDbCommand("SELECT idx FROM Descomposiciones", cnn)

        ada = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ada.Fill(ds, "Descomposiciones")
        idx_conceptos = New DataView(ds.Tables("Descomposiciones"))

        frmMain.IniciarBarraProgreso(idx_conceptos.Count)

        For c = 0 To idx_conceptos.Count - 1
            frmMain.AsignarPorcentajeProgreso(c)

            idx_descomp = idx_conceptos.Item(c).Item("idx")

            c1 = Me.Partida(idx_descomp)

            idx_hijo = c1.GetDataLong("hijo")
            idx_padre = c1.GetDataLong("padre")

            ' Rows whose parent or child concept is missing are skipped here; the final pass
            ' reports them.
            If (Me.ExisteConcepto(idx_hijo)) And (Me.ExisteConcepto(idx_padre)) Then

                hijo = Me.Concepto(idx_hijo)
                precision_coma_flotante = hijo.GetDataPrecio

                padre = Me.Concepto(idx_padre)

                ' Only rows whose child is not a chapter are recalculated. The expected amount is
                ' quantity × child price, rounded to decDC places when the parent is a chapter and
                ' to decDI places otherwise. For example, cant_tipo 2.5 at price 12.34 gives
                ' 30.85, and a stored imp_tipo of 30.84 flags the row.
                If Not hijo.esCapitulo Then
                    cantidad_a_corregir = c1.GetDataDecimal("cant_tipo")

                    If padre.esCapitulo Then
                        imp_1 = RoundDec(cantidad_a_corregir * precision_coma_flotante, decDC)
                    Else
                        imp_1 = RoundDec(cantidad_a_corregir * precision_coma_flotante, decDI)
                    End If

                    imp_3 = c1.GetDataDecimal("imp_tipo")

                    If (imp_1 <> imp_3) Then

                        idx_padre_partidas_perdidas2 = idx_padre_partidas_perdidas2 & idx_descomp & "/"
                        AddLogIntegridadPresupuesto("El importe tipo es incorrecto: " & padre.GetDataCodigo & "/" & hijo.GetDataCodigo)
                        errores_encontrados = errores_encontrados + 1
                        log_errores_it = True
                    End If

                    ' The certified amount is checked the same way from cant_cert against
                    ' imp_cert, independently of the tipo check, so a row can be appended twice.
                    cantidad_a_corregir = c1.GetDataDecimal("cant_cert")

                    If padre.esCapitulo Then
                        imp_1 = RoundDec(cantidad_a_corregir * precision_coma_flotante, decDC)
                    Else
                        imp_1 = RoundDec(cantidad_a_corregir * precision_coma_flotante, decDI)
                    End If

                    imp_2 = c1.GetDataDecimal("imp_cert")

                    If (imp_1 <> imp_2) Then

                        idx_padre_partidas_perdidas2 = idx_padre_partidas_perdidas2 & idx_descomp & "/"
                        AddLogIntegridadPresupuesto("El importe certificado es incorrecto: " & padre.GetDataCodigo & "/" & hijo.GetDataCodigo)
                        errores_encontrados = errores_encontrados + 1
                        log_errores_ic = True
                    End If
                End If
            End If


            ' Both datasets are emptied per row so memory stays flat over large budgets.
            ClearDataSet("Conceptos")
            ClearDataSet("Descomposiciones")
            My.Application.DoEvents()
        Next


        '----------------------------------------------------------------------------
        frmMain.txtInfo.Text = "Comprobando mediciones... "

        ' Any measurement or certification line with idx 0 ends the method with an error box. This
        ' happens before measurement checks, reporting or repair questions.
        cmd = New OleDb.OleDbCommand("SELECT COUNT(*) AS total FROM LineasMedicion WHERE [idx]=0", cnn)

        If CInt(cmd.ExecuteScalar) > 0 Then
            MessageBox.Show("El presupuesto pertenece a la versión 6.0.1 (no es válido)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ActivarEntorno()
            Exit Sub
        End If

        cmd = New OleDb.OleDbCommand("SELECT COUNT(*) AS total FROM LineasCertificacion WHERE [idx]=0", cnn)

        If CInt(cmd.ExecuteScalar) > 0 Then
            MessageBox.Show("El presupuesto pertenece a la versión 6.0.1 (no es válido)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ActivarEntorno()
            Exit Sub
        End If


        log_errores_meds = False
        log_mediciones_perdidas = False


        ' Orphan lines have a partida of 0 or more that matches no Descomposiciones idx; negative
        ' partidas are excluded. They are only logged here, and the optional delete later uses the
        ' same WHERE clause.
        cmd = New OleDb.OleDbCommand("SELECT idx FROM LineasMedicion WHERE ([partida]>=0) AND (NOT [partida] IN (SELECT idx FROM Descomposiciones))", cnn)

        ada = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ada.Fill(ds, "LineasMedicion")
        idx_conceptos = New DataView(ds.Tables("LineasMedicion"))

        For c = 0 To idx_conceptos.Count - 1
            idx_descomp = idx_conceptos.Item(c).Item("idx")
            AddLogIntegridadPresupuesto("Linea de medición perdida: " & idx_descomp)
            errores_encontrados = errores_encontrados + 1
            log_mediciones_perdidas = True

            My.Application.DoEvents()
        Next

        ' Each Descomposiciones row that has measurement lines is checked once. Partida 0 is
        ' included in the orphan query above but excluded here.
        cmd = New OleDb.OleDbCommand("SELECT DISTINCT partida FROM LineasMedicion WHERE [partida]>0", cnn)

        ada = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ada.Fill(ds, "LineasMedicion")
        idx_conceptos = New DataView(ds.Tables("LineasMedicion"))

        frmMain.IniciarBarraProgreso(idx_conceptos.Count)

        For c = 0 To idx_conceptos.Count - 1
            frmMain.AsignarPorcentajeProgreso(c)
            idx_descomp = idx_conceptos.Item(c).Item("partida")
            ' Orphan partidas from the previous query also appear in this list, so rows are loaded
            ' only when they exist.
            If Me.ExistePartida(idx_descomp) Then
                c1 = Me.Partida(idx_descomp)

                ' cant_real must equal the sum of the row's measurement lines. For example, lines
                ' of 2 and 3.5 sum to 5.5, so a cant_real of 5 flags the row.
                cantidad_a_corregir = c1.GetDataDecimal("cant_real")
                If (cantidad_a_corregir <> c1.LineasMedicion.GetSuma) Then
                    idx_padre_partidas_perdidas2 = idx_padre_partidas_perdidas2 & idx_descomp & "/"
                    AddLogIntegridadPresupuesto("La cantidad no coincide con las líneas de medición: " & Me.Concepto(c1.GetDataLong("hijo")).GetDataCodigo)
                    errores_encontrados = errores_encontrados + 1
                    log_errores_meds = True
                End If
            End If

            My.Application.DoEvents()
        Next

        '------------------------------------------------------------------------------

        log_errores_certs = False
        log_certificaciones_perdidas = False

        frmMain.txtInfo.Text = "Comprobando certificaciones... "

        ' Same orphan detection for certification lines, with the same partida >= 0 filter.
        cmd = New OleDb.OleDbCommand("SELECT idx FROM LineasCertificacion WHERE ([partida]>=0) AND (NOT [partida] IN (SELECT idx FROM Descomposiciones))", cnn)

        ada = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ada.Fill(ds, "LineasCertificacion")
        idx_conceptos = New DataView(ds.Tables("LineasCertificacion"))

        For c = 0 To idx_conceptos.Count - 1
            idx_descomp = idx_conceptos.Item(c).Item("idx")
            AddLogIntegridadPresupuesto("Linea de certificación perdida: " & idx_descomp)
            errores_encontrados = errores_encontrados + 1
            log_certificaciones_perdidas = True

            My.Application.DoEvents()
        Next

        ' Each row with certification lines must have cant_cert equal to the sum of those lines.
        cmd = New OleDb.OleDbCommand("SELECT DISTINCT partida FROM LineasCertificacion WHERE [partida]>0", cnn)

        ada = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ada.Fill(ds, "LineasCertificacion")
        idx_conceptos = New DataView(ds.Tables("LineasCertificacion"))

        frmMain.IniciarBarraProgreso(idx_conceptos.Count)

        For c = 0 To idx_conceptos.Count - 1
            frmMain.AsignarPorcentajeProgreso(c)
            idx_descomp = idx_conceptos.Item(c).Item("partida")
            If Me.ExistePartida(idx_descomp) Then
                c1 = Me.Partida(idx_descomp)

                cantidad_a_corregir = c1.GetDataDecimal("cant_cert")
                If (cantidad_a_corregir <> c1.LineasCertificacion.GetSuma) Then
                    idx_padre_partidas_perdidas2 = idx_padre_partidas_perdidas2 & idx_descomp & "/"
                    AddLogIntegridadPresupuesto("La cantidad no coincide con las líneas de certificación: " & Me.Concepto(c1.GetDataLong("hijo")).GetDataCodigo)
                    errores_encontrados = errores_encontrados + 1
                    log_errores_certs = True
                End If
            End If

            My.Application.DoEvents()
        Next

        '------------------------------------------------------------------------------

        frmMain.txtInfo.Text = "Comprobando descomposiciones... "

        ' A row that names the same concept as parent and child stops the check. This exit calls
        ' ClearDataSet("PMT") without the UpdateDataSet("PMT") done at the normal end.
        cmd = New OleDb.OleDbCommand("SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=[hijo]", cnn)

        If CInt(cmd.ExecuteScalar) > 0 Then
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error grave: existe un registro en Descomposiciones donde [padre]=[hijo].", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClearDataSet("PMT")
            ActivarEntorno()
            Exit Sub
        End If

        ' Last pass: every parent/child link. Rows with padre of 0 or less are skipped, and a
        ' missing parent or child concept is logged by its idx.
        cmd = New OleDb.OleDbCommand("SELECT padre, hijo FROM Descomposiciones", cnn)

        ada = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ada.Fill(ds, "Descomposiciones")
        idx_conceptos = New DataView(ds.Tables("Descomposiciones"))

        frmMain.IniciarBarraProgreso(idx_conceptos.Count)

        For c = 0 To idx_conceptos.Count - 1
            frmMain.AsignarPorcentajeProgreso(c)

            idx_padre = idx_conceptos.Item(c).Item("padre")
            If (idx_padre > 0) Then
                If (Me.ExisteConcepto(idx_padre)) Then
                    padre = Me.Concepto(idx_padre)
                    idx_hijo = idx_conceptos.Item(c).Item("hijo")
                    If (Me.ExisteConcepto(idx_hijo)) Then
                        hijo = Me.Concepto(idx_hijo)
                        ' The cycle search runs only outside developer mode, the opposite of the
                        ' developer-only checks in the concept pass.
                        If (Not version_desarrolladores) Then
                            If Me.ExisteEstructuraCiclica(idx_padre, idx_hijo) Then
                                AddLogIntegridadPresupuesto("Existe una estructura cíclica en " & padre.GetDataCodigo & " / " & hijo.GetDataCodigo)
                                errores_encontrados = errores_encontrados + 1
                            End If
                        End If
                    Else
                        AddLogIntegridadPresupuesto("Falta el concepto: " & idx_hijo & " que aparece en la descomposición del concepto:" & padre.GetDataCodigo)
                        errores_encontrados = errores_encontrados + 1
                    End If
                Else
                    AddLogIntegridadPresupuesto("Falta el concepto: " & idx_padre)
                    errores_encontrados = errores_encontrados + 1
                    log_falta_concepto = True
                End If
            End If
            My.Application.DoEvents()
        Next


        ' Environment and cursor are restored before the summary, so the repair questions below
        ' run with the form active again.
        frmMain.AsignarPorcentajeProgreso(idx_conceptos.Count)
        ActivarEntorno()

        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default
        ' With nothing found the method returns without saving the PMT dataset and without
        ' refreshing the grid.
        If errores_encontrados = 0 Then
            MessageBox.Show("Prueba finalizada sin errores.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            ' Pending changes are saved and the dataset emptied before any repair runs.
            UpdateDataSet("PMT")
            ClearDataSet("PMT")

            MessageBox.Show("Encontrados " & errores_encontrados & " errores, puede encontrar un informe en el archivo:" & vbCrLf & Me.rutaOriginal & ".inf", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If


        ' Repairs are offered only for flags that were set, in this order: recover lost items,
        ' descomposition sums, delete orphan measurement lines, measurement sums, delete orphan
        ' certification lines, certification sums, importe tipo, importe certificado, texts. Each
        ' accepted repair is wrapped in the progress bar and wait cursor.
        If (log_partidas_perdidas) Then
            If (MessageBox.Show("¿Desea recuperar las partidas pérdidas?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    Me.RecuperarPartidasPerdidas()
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_partidas_perdidas = False
                End If
        End If

        If (log_errores) Then
            If (MessageBox.Show("¿Desea arreglar los errores de cálculo en descomposiciones?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    ' Receives the concept id string built in the concept pass.
                    Me.CorregirDescomposiciones(idx_padre_partidas_perdidas)
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_errores = False
                End If
        End If

        If (log_mediciones_perdidas) Then
            If (MessageBox.Show("¿Desea eliminar las líneas de medición perdidas?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                ' Deletes every measurement line with a non-negative partida that has no row in Descomposiciones.
                Ejecutar("DELETE * FROM LineasMedicion WHERE ([partida]>=0) AND (NOT [partida] IN (SELECT idx FROM Descomposiciones))")
                log_mediciones_perdidas = False
            End If
        End If

        If (log_errores_meds) Then
            If (MessageBox.Show("¿Desea arreglar los errores de cálculo en mediciones?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    ' Receives the shared row id string, which also contains ids flagged by the
                    ' amount and certification checks.
                    Me.CorregirMediciones(idx_padre_partidas_perdidas2)
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_errores_meds = False
                End If
        End If

        If (log_certificaciones_perdidas) Then
            If (MessageBox.Show("¿Desea eliminar las líneas de certificación perdidas?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                ' Deletes every certification line with a non-negative partida that has no row in Descomposiciones.
                Ejecutar("DELETE * FROM LineasCertificacion WHERE ([partida]>=0) AND (NOT [partida] IN (SELECT idx FROM Descomposiciones))")
                log_certificaciones_perdidas = False
            End If
        End If

        If (log_errores_certs) Then
            If (MessageBox.Show("¿Desea arreglar los errores de cálculo en certificaciones?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    ' Same shared row id string as the measurement repair.
                    Me.CorregirCertificaciones(idx_padre_partidas_perdidas2)
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_errores_certs = False
                End If
        End If

        If (log_errores_it) Then
            If (MessageBox.Show("¿Desea arreglar los errores en los importes tipo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    ' Same shared row id string as the other row-level repairs.
                    Me.CorregirImportesTipo(idx_padre_partidas_perdidas2)
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_errores_it = False
                End If
        End If

        If (log_errores_ic) Then
            If (MessageBox.Show("¿Desea arreglar los errores en los importes certificados?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    Me.CorregirImportesCert(idx_padre_partidas_perdidas2)
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_errores_it = False
                End If
        End If

        If (log_falta_texto) Then
            If (MessageBox.Show("¿Desea arreglar los errores en los textos?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    frmMain.ActivarBarraProgreso()
                    frmMain.Cursor = Cursors.WaitCursor
                    Me.CorregirTextos()
                    frmMain.Cursor = Cursors.Default
                    frmMain.DesactivarBarraProgreso()
                log_falta_texto = False
                End If
        End If

        ' Saves whatever the chosen repairs changed, then enables saving and redraws the grid at
        ' the current cell so the corrected values show.
        UpdateDataSet("PMT")
        ClearDataSet("PMT")

        frmMain.tsbGuardar.Enabled = True
        frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)

        MessageBox.Show("Comprobación de integridad finalizada.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)


    End Sub


End Class
