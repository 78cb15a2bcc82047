Imports System.Data.OleDb
Imports System.IO
Imports System.Net


''' <summary>
''' Generates a budget file automatically from a template and records how it was built.
''' CrearPresupuestoAutomatico asks where to save and calls GenerarPresupuestoAutomatico. The
''' generator fetches the template, either downloaded through DescargarArchivo or copied from the
''' open budget in developer mode. It then evaluates each chapter's and line's conditions and
''' formulas against the surface in respuestas(0), prunes and renumbers lines, writes per-surface
''' cost notes into opciones_auto and stores the settings through GrabarOpcionesAutomatico.
''' CalcularImportePresupuestoAutomatico repeats the same evaluation on a separate budget object,
''' auto_pmt, only to return the total. State is shared through modVarTypes (pmt, base_tipo,
''' respuestas, superficies and the flags generacion_correcta, generando_automatico and
''' grabar_deshacer), and the remaining routines ask the server for versions, notices and updates
''' over HTTP POST.
''' </summary>
Module modTDB


    ''' <summary>
    ''' Picks the target file, runs GenerarPresupuestoAutomatico and then reopens a budget. Which
    ''' budget is reopened depends on generacion_correcta, which the generator sets False when it
    ''' starts and True only after every step has succeeded.
    ''' </summary>
    Public Sub CrearPresupuestoAutomatico()
        ' In the student edition only one automatic budget is allowed; the file auto.xml in the
        ' Temp folder marks that one has already been made.
        If modVarTypes.version_estudiantes = True Then
            If modFileManager.ExisteArchivo(My.Application.Info.DirectoryPath & "\" & "Temp\" & "auto.xml") = True Then
                MessageBox.Show("Para seguir generando automáticos deberá adquirir la versión completa", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else
                ' Creates the marker by copying the current options file for base_tipo, so its
                ' presence blocks the next attempt.
                modFileManager.CopiarArchivo(My.Application.Info.DirectoryPath & "\" & "Temp\" & "opciones_" & modVarTypes.base_tipo & ".xml", My.Application.Info.DirectoryPath & "\" & "Temp\" & "auto.xml")
            End If
        End If
        Dim ruta_archivo As String
        Try
            ' The main form's shared save dialog supplies the path. Cancel ends silently, while an
            ' empty name or a refused overwrite returns the user to the qualities form.
            With frmMain.sfdGuardar
                .Title = "Guardar presupuesto automático..."
                .Filter = "Presupuestos de NORNEDOR v7(*.pm7)|*.pm7"
                ' When the user setting confUltimoDir is "SI", the dialog opens in the directory
                ' stored under ultimoDir; otherwise it opens in the Presupuestos folder beside the
                ' executable.
                If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                    .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
                Else
                    .InitialDirectory = My.Application.Info.DirectoryPath & "\" & "Presupuestos\"
                End If
                .FileName = ""
                If .ShowDialog = DialogResult.Cancel Then Exit Sub
                If .FileName = "" Then
                    frmQualitiesAuto.Show()
                    Exit Sub
                End If
                ' The extension check ignores case, so "obra.PM7" is kept as typed and "obra"
                ' becomes "obra.pm7".
                If .FileName.ToLower.EndsWith(".pm7") = False Then .FileName = .FileName & ".pm7"
                If modFileManager.ExisteArchivo(.FileName) = True Then
                    If MessageBox.Show("PRECAUCIÓN:" & vbCrLf & _
                                        "  Va a sobreescribir un presupuesto existente." & vbCrLf & _
                                        vbTab & vbTab & "¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                        frmQualitiesAuto.Show()
                        Exit Sub
                    ElseIf Not .FileName.StartsWith("\\") Then
                        modFileManager.EliminarArchivo(.FileName)
                    End If
                End If
                ' Only a confirmed, non-cancelled choice reaches this line, so ruta_archivo is
                ' always set before it is used.
                ruta_archivo = .FileName
            End With
            ' Paths on network shares are refused before anything is generated or written.
            If ruta_archivo.StartsWith("\\") Then
                MessageBox.Show("Error de acceso. No se puedo crear el presupuesto (no se permite acceder a discos duros de servidores).")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("Error de acceso. No se puedo crear el presupuesto.")
            Exit Sub
        End Try

        frmMain.Cursor = Cursors.WaitCursor
        ' In developer mode the open budget is the template. Its original path is saved in
        ' ruta_automatico_temporal so it can be reopened once the generated file has been closed.
        If modVarTypes.version_desarrolladores = True Then
            modVarTypes.ruta_automatico_temporal = modVarTypes.pmt.rutaOriginal
            GenerarPresupuestoAutomatico(ruta_archivo)
            If modVarTypes.generacion_correcta = True Then
                If MessageBox.Show("¿Desea abrir el resultado?", "NORNEDOR", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    ' Opens the result in a new instance of this executable with /w and the quoted
                    ' path, so this instance can go on to reopen the template.
                    Call Shell(Application.ExecutablePath & " /w " & Chr(34) & ruta_archivo & Chr(34), AppWinStyle.MinimizedFocus)
                    Call My.Application.DoEvents()
                End If
            Else
                MessageBox.Show("Error en la generación del presupuesto.")
            End If
            ' pmt now holds the generated budget; it and the grid form are closed before the
            ' switch back.
            modVarTypes.pmt.Cerrar()
            frmGrid1.Close()
            ' GenerarPresupuestoAutomatico clears this flag in its developer branch; setting it
            ' again keeps the session in developer mode for the next run.
            modVarTypes.version_desarrolladores = True
            modKernel.AbrirPresupuesto(modVarTypes.ruta_automatico_temporal)
        Else
            GenerarPresupuestoAutomatico(ruta_archivo)
            ' pmt holds the generated file here; it is closed before the report and opened again
            ' by AbrirPresupuesto below.
            modVarTypes.pmt.Cerrar()
            If modVarTypes.generacion_correcta = True Then
                Dim sXML As MSXML2.XMLHTTP60
                Dim sURL As String
                Dim sStrBody As String
                ' The usage report is synchronous: the False passed to open makes send block until
                ' the server replies.
                sXML = New MSXML2.XMLHTTP60Class
                Dim serie As String
                Dim res As String
                Try
                    ' The serial key stored in the user settings identifies the installation to
                    ' the server.
                    serie = GetSetting("NORNEDOR", "CfgUser", "v9Key", "")
                    sURL = "http://www.vendor.example/app/web/gen_auto"
                    sXML.open("POST", sURL, False)
                    sXML.setRequestHeader("Content-Type", _
                    "application/x-www-form-urlencoded")
                    ' The form body carries the serial, the local time as text, base_tipo joined
                    ' to codigo_opciones by a dash, and the options XML.
                    sStrBody = "num_serie=" & serie & _
                               "&fecha=" & Now.ToString & _
                               "&base_tipo=" & modVarTypes.base_tipo & "-" & modVarTypes.codigo_opciones & _
                               "&opciones_auto=" & modVarTypes.opciones_auto
                    sXML.send(sStrBody)
                    res = sXML.responseText
                Catch ex As Exception
                    ' A failed report is only logged and never stops the generated budget from
                    ' being opened.
                    AddLog("modTDB.CrearPresupuestoAutomatico: " & ex.Message)
                End Try
                modKernel.AbrirPresupuesto(ruta_archivo)
            Else
                MessageBox.Show("Error en la generación del presupuesto. Consulte al servicio técnico")
            End If
        End If
        ' The cursor is restored in both modes; the Exit Sub paths above all return before the
        ' wait cursor is set.
        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Downloads url into ruta_destino and returns True on success or False on any failure, moving
    ''' the main form's progress bar while it reads.
    ''' </summary>
    Public Function DescargarArchivo(ByVal url As String, ByVal ruta_destino As String) As Boolean
        Try
            ' For strings, = Nothing in VB is also true for the empty string, so both Nothing and
            ' "" are rejected here.
            If url = Nothing Or ruta_destino = Nothing Then
                Return False
            End If
            ' The old file is removed first, so after a failed download the destination may no
            ' longer exist.
            If modFileManager.ExisteArchivo(ruta_destino) = True Then modFileManager.EliminarArchivo(ruta_destino)
            Dim BitsDescargados() As Byte
            Dim Contador, Tamano As Integer
            Dim ConexionInternet As WebRequest
            Dim RespuestaInternet As WebResponse
            Dim FlujoInternet As IO.Stream
            ConexionInternet = WebRequest.Create(url)
            Try
                ' An HTTP error or an unreachable host returns False here, before the destination
                ' file is created.
                RespuestaInternet = ConexionInternet.GetResponse()
            Catch ex As Exception
                Return False
            End Try
            FlujoInternet = RespuestaInternet.GetResponseStream()
            ' The byte count comes from the response's Content-Length, and the loop below reads
            ' exactly that many bytes.
            Tamano = RespuestaInternet.ContentLength
            ReDim BitsDescargados(Tamano)
            frmMain.IniciarBarraProgreso(Tamano)
            frmMain.txtInfo.Text = "Generando presupuesto..."
            ' Reads one byte at a time. Every 1024 bytes (at 0, 1024, 2048 and so on) it moves the
            ' progress bar and processes pending window messages so the form stays responsive.
            For Contador = 0 To Tamano - 1
                BitsDescargados(Contador) = CByte(FlujoInternet.ReadByte())
                If Contador Mod 1024 = 0 Then frmMain.AsignarPorcentajeProgreso(Contador) : Application.DoEvents()
            Next
            ' The file is written only after the whole body has been read. File.Create overwrites
            ' any file, and Using closes it even if Write throws.
            Using f As IO.Stream = File.Create(ruta_destino)
                f.Write(BitsDescargados, 0, Tamano)
            End Using
            Return True
        Catch ex As System.Exception
            AddLog("modInternet.DescargarArchivo: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the generated budget to ruta_archivo in three passes over the chapters (the children
    ''' of the root concept): evaluation and pruning, header cleanup, then renaming and totals. It
    ''' then drops the template-only columns and tables. Any exception is logged and leaves
    ''' generacion_correcta False.
    ''' </summary>
    Public Sub GenerarPresupuestoAutomatico(ByVal ruta_archivo As String)
        Try
            ' Undo recording stays off and generando_automatico stays on for the whole run; both
            ' are switched back only at the end of a successful generation.
            modVarTypes.grabar_deshacer = False
            modVarTypes.generacion_correcta = False
            modVarTypes.generando_automatico = True

            Dim importe_real As Decimal

            Dim sSuperficie_in_PHPScript, sPHPScript As String
            Dim sp_cmd As String
            Dim cmd As OleDbCommand

            sSuperficie_in_PHPScript = ""
            sPHPScript = ""
            Dim nueva_formula, nueva_codigo, condiciones As String
            Dim cod_concepto_tipo As clsConcepto
            Dim cod_concepto As clsConcepto
            Dim auxDsc, auxDsc_raiz As clsDescomposicion
            Dim auxDsc_view As DataView
            Dim es_valida As Boolean
            Dim sxml, sCodigo As String
            Dim idx_concepto, idx_concepto_tipo, idxPadre, idx_nuevo_concepto As Long
            Dim pem As Decimal
            Dim j, superficieIndex As Integer
            Dim rev As String
            Dim partida, partida_tipo As clsPartida
            Dim posicion As Integer
            Dim posicion_may As Integer
            Dim preciop_tipo As Decimal
            Dim bGeneraNuevoConcepto As Boolean
            Dim tCantPem As Decimal
            Dim descr As DataSet
            Dim da As OleDbDataAdapter
            Dim superficie_sIni, superficie_sCal As Decimal
            Dim superficie_data, js_capitulo, php_capitulo, id_superficie_tipo As String
            Dim pc As Decimal

            ' The developer branch copies the open budget file as the template and sets normal
            ' attributes so the copy can be edited. It clears the flag here;
            ' CrearPresupuestoAutomatico sets it again afterwards.
            If modVarTypes.version_desarrolladores = True Then
                superficie_data = modVarTypes.pmt.rutaPresupuesto
                modFileManager.CopiarArchivo(superficie_data, ruta_archivo)
                File.SetAttributes(ruta_archivo, FileAttributes.Normal)
                frmGrid1.Close()
                modVarTypes.version_desarrolladores = False
            Else
                Dim Url As String
                ' Otherwise the template for ruta_tipo is downloaded straight to the destination;
                ' a failed download exits with generacion_correcta still False.
                Url = "http://www.downloads.example/v9/2017/" & modVarTypes.ruta_tipo
                If DescargarArchivo(Url, ruta_archivo) = False Then Exit Sub
            End If
            ' From here on pmt refers to the new file, which is passed as both of its paths.
            modVarTypes.pmt = New clsPMTv8(ruta_archivo, ruta_archivo)

            ' The first answer is the surface used by every condition and formula. An empty answer
            ' counts as 0; other text is converted to Decimal implicitly, so non-numeric text
            ' throws and ends in the handler below.
            If modVarTypes.respuestas(0) = "" Then
                superficie_sIni = 0
            Else
                superficie_sIni = modVarTypes.respuestas(0)
            End If

            ' Rows with padre 0 are the chapters, read in their stored order.
            sp_cmd = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            cmd = New OleDbCommand(sp_cmd, modVarTypes.pmt.cnn)
            da = New OleDbDataAdapter(cmd)
            descr = New DataSet
            da.Fill(descr, "Descomposiciones")
            auxDsc_view = New DataView(descr.Tables("Descomposiciones"))

            ' Each chapter gets a band of 100 progress steps: chapter i starts at i*100, and its
            ' line j is shown as i*100+j.
            frmMain.IniciarBarraProgreso(auxDsc_view.Count * 100)
            posicion_may = 0

            For i As Integer = 0 To auxDsc_view.Count - 1
                js_capitulo = ""
                php_capitulo = ""
                bGeneraNuevoConcepto = False
                frmMain.AsignarPorcentajeProgreso(i * 100)

                idx_concepto_tipo = CType(auxDsc_view.Item(i)("idx"), Long)
                ' The chapter's row gives its condition; its child concept gives the code and
                ' short text used for messages and the script header.
                partida_tipo = modVarTypes.pmt.Partida(idx_concepto_tipo)
                condiciones = partida_tipo.GetDataString("condiciones")
                idx_concepto = partida_tipo.GetDataLong("hijo")
                cod_concepto_tipo = modVarTypes.pmt.Concepto(idx_concepto)
                nueva_codigo = cod_concepto_tipo.GetDataCodigo
                nueva_formula = cod_concepto_tipo.GetDataTextoCorto()

                ' A chapter condition is evaluated with the surface and the chapter's own
                ' cant_tipo; a chapter with no condition is kept.
                If condiciones <> "" Then
                    modVarTypes.error_en_expresion = False
                    tCantPem = partida_tipo.GetDataDecimal("cant_tipo")
                    es_valida = modExpressions.EvaluarExpresionBooleana(condiciones, superficie_sIni, tCantPem)
                Else
                    es_valida = True
                End If

                ' When a test chapter code is set, it overrides the condition: only the chapter
                ' whose concept code equals it is kept.
                If modVarTypes.codigo_capitulo_pruebas <> "" Then
                    Dim in_cap As String = modVarTypes.pmt.Concepto(partida_tipo.GetDataLong("hijo")).GetDataCodigo()
                    es_valida = (in_cap = modVarTypes.codigo_capitulo_pruebas)
                End If

                ' Rejected rows are only marked with modificado = -1; the DELETE statements after
                ' the loop remove them all together.
                If es_valida = False Then
                    partida_tipo.SetDataInteger("modificado", -1)
                Else
                    ' Kept chapters are numbered 1, 2, 3 and so on in order, which closes the gaps
                    ' left by rejected chapters.
                    posicion_may += 1
                    partida_tipo.SetDataLong("posicion", posicion_may)
                    partida_tipo.SetDataDecimal("imp_real", 0)
                    ' Each chapter's PHP text begins with a comment line holding the chapter code
                    ' and short text.
                    php_capitulo &= "// " & nueva_codigo & " " & cod_concepto_tipo.GetDataTextoCorto & vbCrLf

                    auxDsc = cod_concepto_tipo.Descomposicion
                    posicion = 0
                    ' Each child row is a budget line: its partida supplies condiciones, formula
                    ' and cant_tipo, and its concept supplies the code and unit price.
                    For j = 0 To auxDsc.numeroHijos - 1
                        frmMain.AsignarPorcentajeProgreso(i * 100 + j)
                        idx_concepto = CType(auxDsc.data_view.Item(j)("idx"), Long)
                        partida = modVarTypes.pmt.Partida(idx_concepto)
                        idx_concepto = partida.GetDataLong("hijo")
                        cod_concepto = modVarTypes.pmt.Concepto(idx_concepto)
                        sCodigo = cod_concepto.GetDataCodigo
                        rev = partida.GetDataString("formula")
                        condiciones = partida.GetDataString("condiciones")
                        preciop_tipo = cod_concepto.GetDataPrecio

                        tCantPem = partida.GetDataDecimal("cant_tipo")

                        If condiciones <> "" Then
                            modVarTypes.error_en_expresion = False
                            ' Any condition containing S sets bGeneraNuevoConcepto for the
                            ' chapter.
                            If condiciones.Contains("S") Then bGeneraNuevoConcepto = True
                            es_valida = modExpressions.EvaluarExpresionBooleana(condiciones, superficie_sIni, tCantPem)
                            ' An evaluation error is reported with the chapter code, line code and
                            ' position; the line is then kept or dropped according to what
                            ' es_valida received.
                            If modVarTypes.error_en_expresion = True Then
                                idx_nuevo_concepto = partida.GetDataLong("padre")
                                idx_concepto = partida.GetDataLong("hijo")
                                nueva_codigo = cod_concepto_tipo.GetDataCodigo
                                sCodigo = cod_concepto.GetDataCodigo
                                sxml = partida.GetDataPosicion
                                MessageBox.Show("Error en expresión booleana: " & condiciones & vbCrLf & " // Capítulo: " & nueva_codigo & vbCrLf & " // Partida: " & sCodigo & vbCrLf & " // Posición (Id): " & sxml, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        Else
                            es_valida = True
                        End If

                        If es_valida = False Then
                            partida.SetDataInteger("modificado", -1)
                        Else
                            ' With an empty formula, cant_tipo is a quantity per unit of surface.
                            ' Example: cant_tipo 0,35 and surface 120 give 42,00. The JS and PHP
                            ' lines repeat the same rounding to two decimals.
                            If rev = "" Then
                                ' For base type H03, a line that has a condition is wrapped in an
                                ' if on that condition in both scripts; otherwise the line always
                                ' adds to importe.
                                If modVarTypes.base_tipo = "H03" And condiciones <> "" Then
                                    js_capitulo &= "if (" & condiciones & ") importe += (Math.round((Math.round(" & tCantPem & " * superficie * 100)/100) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                    php_capitulo &= "if (" & condiciones & ") $importe += round2ok(round2ok(" & tCantPem & " * $superficie) * " & preciop_tipo & ");" & vbCrLf
                                Else
                                    js_capitulo &= "importe += (Math.round((Math.round(" & tCantPem & " * superficie * 100)/100) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                    php_capitulo &= "$importe += round2ok(round2ok(" & tCantPem & " * $superficie) * " & preciop_tipo & ");" & vbCrLf
                                End If
                                tCantPem = modTools.RoundDec(tCantPem * superficie_sIni, 2)
                            ElseIf rev = "=" Then
                                If modVarTypes.base_tipo = "H03" And condiciones <> "" Then
                                    js_capitulo &= "if (" & condiciones & ") importe += (Math.round((Math.round(" & tCantPem & " * 100)/100) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                    php_capitulo &= "if (" & condiciones & ") $importe += round2ok(round2ok(" & tCantPem & ") * " & preciop_tipo & ");" & vbCrLf
                                Else
                                    js_capitulo &= "importe += (Math.round((Math.round(" & tCantPem & " * 100)/100) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                    php_capitulo &= "$importe += round2ok(round2ok(" & tCantPem & ") * " & preciop_tipo & ");" & vbCrLf
                                End If
                            ElseIf rev = "#" Then
                                php_capitulo &= "$cant = " & tCantPem & " * $superficie;" & vbCrLf
                                php_capitulo &= "if (($cant > 0) and ($cant < 1)) $cant = 1;" & vbCrLf
                                If modVarTypes.base_tipo = "H03" And condiciones <> "" Then
                                    js_capitulo &= "if (" & condiciones & ") importe += (Math.round(Math.round(cant) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                    php_capitulo &= "if (" & condiciones & ") $importe += round2ok(round_ok($cant) * " & preciop_tipo & ");" & vbCrLf
                                Else
                                    js_capitulo &= "importe += (Math.round(Math.round(cant) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                    php_capitulo &= "$importe += round2ok(round_ok($cant) * " & preciop_tipo & ");" & vbCrLf
                                End If
                                tCantPem = tCantPem * superficie_sIni
                                If tCantPem > 0 And tCantPem < 1 Then
                                    tCantPem = 1
                                Else
                                    tCantPem = modTools.RoundDec(tCantPem, 0)
                                End If
                            Else
                                ' Any other formula is an arithmetic expression over the surface;
                                ' clearing the error flag here means a True value afterwards comes
                                ' only from the evaluations below.
                                modVarTypes.error_en_expresion = False

                                ' A leading # means cant_tipo times the expression is rounded to
                                ' two decimals and then counted in whole units, using the same
                                ' 0-to-1 rule as above.
                                If rev.StartsWith("#") Then
                                    rev = rev.Substring(1)
                                    If modVarTypes.base_tipo = "H03" And condiciones <> "" Then
                                        js_capitulo &= "if (" & condiciones & ") importe += (Math.round(Math.round(" & rev & ") * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                        php_capitulo &= "if (" & condiciones & ") $importe += round2ok(round_ok(" & rev & ") * " & preciop_tipo & ");" & vbCrLf
                                    Else
                                        js_capitulo &= "importe += (Math.round(Math.round(" & rev & ") * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                        php_capitulo &= "$importe += round2ok(round_ok(" & rev & ") * " & preciop_tipo & ");" & vbCrLf
                                    End If
                                    tCantPem = modTools.RoundDec(tCantPem * modExpressions.EvaluarExpresionFormula(rev, superficie_sIni, tCantPem), 2)

                                    If tCantPem > 0 And tCantPem < 1 Then
                                        tCantPem = 1
                                    Else
                                        tCantPem = modTools.RoundDec(tCantPem, 0)
                                    End If
                                ElseIf rev.StartsWith("®") Then
                                    rev = rev.Substring(1)

                                    If modVarTypes.base_tipo = "H03" And condiciones <> "" Then
                                        js_capitulo &= "if (" & condiciones & ") importe += (Math.round(Math.ceil(" & rev & ") * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                        php_capitulo &= "if (" & condiciones & ") $importe += round2ok(ceil(" & rev & ") * " & preciop_tipo & ");" & vbCrLf
                                    Else
                                        js_capitulo &= "importe += (Math.round(Math.ceil(" & rev & ") * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                        php_capitulo &= "$importe += round2ok(ceil(" & rev & ") * " & preciop_tipo & ");" & vbCrLf
                                    End If
                                    tCantPem = modTools.RoundDec(tCantPem * modExpressions.EvaluarExpresionFormula(rev, superficie_sIni, tCantPem), 2)
                                    If tCantPem > 0 And tCantPem < 1 Then
                                        tCantPem = 1
                                    Else
                                        tCantPem = Math.Ceiling(tCantPem)
                                    End If
                                ElseIf rev.StartsWith("""") Then
                                    tCantPem = 0
                                    cod_concepto.SetDataString("resumen", rev.Replace("""", ""))
                                Else
                                    If modVarTypes.base_tipo = "H03" And condiciones <> "" Then
                                        js_capitulo &= "if (" & condiciones & ") importe += (Math.round((Math.round(" & tCantPem & " * (" & rev & ") * 100)/100) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                        php_capitulo &= "if (" & condiciones & ") $importe += round2ok(round2ok(" & tCantPem & " * (" & rev & ")) * " & preciop_tipo & ");" & vbCrLf
                                    Else
                                        js_capitulo &= "importe += (Math.round((Math.round(" & tCantPem & " * (" & rev & ") * 100)/100) * " & preciop_tipo & " * 100)/100);" & vbCrLf
                                        php_capitulo &= "$importe += round2ok(round2ok(" & tCantPem & " * (" & rev & ")) * " & preciop_tipo & ");" & vbCrLf
                                    End If
                                    tCantPem = modTools.RoundDec(tCantPem * modExpressions.EvaluarExpresionFormula(rev, superficie_sIni, tCantPem), 2)
                                End If

                                If modVarTypes.error_en_expresion = True Then
                                    nueva_codigo = cod_concepto_tipo.GetDataCodigo
                                    sCodigo = cod_concepto.GetDataCodigo
                                    sxml = partida.GetDataPosicion
                                    MessageBox.Show("Error en expresión aritmética: " & rev & vbCrLf & " // Capítulo: " & nueva_codigo & vbCrLf & " // Partida: " & sCodigo & vbCrLf & " // Posición (Id): " & sxml, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If

                            ' The line amount is quantity × unit price rounded to two decimals;
                            ' for example, 31,00 × 12,35 = 382,85.
                            importe_real = modTools.RoundDec(tCantPem * preciop_tipo, 2)
                            sCodigo = cod_concepto.GetDataCodigo

                            ' A zero quantity drops the line unless its code contains @. Such @
                            ' lines, including quoted text lines, survive here and are sorted out
                            ' in the header pass below.
                            If sCodigo.Contains("@") = False And tCantPem = 0 Then
                                partida.SetDataInteger("modificado", -1)
                            Else
                                ' Kept lines are renumbered from 1 within the chapter and store
                                ' the computed quantity and amount in place of the template
                                ' values.
                                posicion += 1
                                partida.SetDataLong("posicion", posicion)
                                partida.SetDataDecimal("cant_tipo", tCantPem)
                                partida.SetDataDecimal("imp_tipo", importe_real)
                            End If
                        End If
                        ' Each line's changes are written back straight away.
                        modVarTypes.pmt.UpdateDataSet("Descomposiciones")
                    Next

                    ' Concept edits, such as a new resumen, are saved, and then the cached
                    ' concepts are cleared so the next chapter reads fresh rows.
                    modVarTypes.pmt.UpdateDataSet("Conceptos")
                    modVarTypes.pmt.ClearDataSet("Conceptos")

                    My.Application.DoEvents()

                    ' Every uppercase S in the chapter's PHP text, the header comment included,
                    ' becomes $superficie.
                    php_capitulo = php_capitulo.Replace("S", "$superficie")

                    ' Tokens made of a number from 31 to 3000 followed by a letter a to p become
                    ' variables. X45b becomes revestimiento45$b in JS and $revestimiento45#b in
                    ' PHP; 45b becomes (trabajo45$b) or ($trabajo45#b). Going from high numbers to
                    ' low replaces 1300a before 300a can match its tail, and the X form is
                    ' replaced before the bare form.
                    For k As Integer = 3000 To 31 Step -1
                        For h As Integer = 0 To 15
                            id_superficie_tipo = Chr(97 + h)
                            js_capitulo = js_capitulo.Replace("X" & k & (id_superficie_tipo), "revestimiento" & k & "$" & id_superficie_tipo & "")
                            php_capitulo = php_capitulo.Replace("X" & k & (id_superficie_tipo), "$revestimiento" & k & "#" & id_superficie_tipo & "")
                            js_capitulo = js_capitulo.Replace(k & (id_superficie_tipo), "(trabajo" & k & "$" & id_superficie_tipo & ")")
                            php_capitulo = php_capitulo.Replace(k & (id_superficie_tipo), "($trabajo" & k & "#" & id_superficie_tipo & ")")
                        Next
                    Next

                    ' In either case the chapter's PHP text is appended to the whole script.
                    If bGeneraNuevoConcepto = True Then
                        My.Application.DoEvents()
                        sPHPScript &= php_capitulo
                    Else
                        sPHPScript &= php_capitulo
                    End If
                End If
                ' Line changes are saved and the cache is cleared for every chapter, rejected ones
                ' included, so the next chapter starts from fresh rows.
                modVarTypes.pmt.UpdateDataSet("Descomposiciones")
                modVarTypes.pmt.ClearDataSet("Descomposiciones")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()

            ' Translates the condition syntax into PHP: | and & become or and and, the #
            ' separators left by the token pass vanish (giving $revestimiento45b), braces and
            ' brackets become parentheses, and ¬ becomes !.
            sPHPScript = sPHPScript.Replace("|", " or ")
            sPHPScript = sPHPScript.Replace("&", " and ")
            sPHPScript = sPHPScript.Replace("#", "")
            sPHPScript = sPHPScript.Replace("{", "(")
            sPHPScript = sPHPScript.Replace("}", ")")
            sPHPScript = sPHPScript.Replace("¬", "!")
            sPHPScript = sPHPScript.Replace("[", "(")
            sPHPScript = sPHPScript.Replace("]", ")")
            ' Decimal commas become points, while a comma followed by a space survives through the
            ' temporary ç. For example, "f(1,5, 2)" becomes "f(1.5, 2)".
            sPHPScript = sPHPScript.Replace(", ", "ç ")
            sPHPScript = sPHPScript.Replace(",", ".")
            sPHPScript = sPHPScript.Replace("ç", ",")
            ' H03 conditions use Z variables and the other base types use A to G; every occurrence
            ' of those letters gets a $ prefix.
            If modVarTypes.base_tipo = "H03" Then
                sPHPScript = sPHPScript.Replace("Z", "$Z")
            Else
                sPHPScript = sPHPScript.Replace("A", "$A")
                sPHPScript = sPHPScript.Replace("B", "$B")
                sPHPScript = sPHPScript.Replace("C", "$C")
                sPHPScript = sPHPScript.Replace("D", "$D")
                sPHPScript = sPHPScript.Replace("E", "$E")
                sPHPScript = sPHPScript.Replace("F", "$F")
                sPHPScript = sPHPScript.Replace("G", "$G")
            End If

            ' The finished script is only written to the debug output.
            Debug.Print(sPHPScript)

            ' The order of the cleanup matters: rejected rows go first, then concepts no longer
            ' used as a child, then rows whose parent concept was just removed.
            sp_cmd = "DELETE FROM Descomposiciones WHERE [modificado]=(-1)"
            modVarTypes.pmt.Ejecutar(sp_cmd)
            sp_cmd = "DELETE * FROM Conceptos WHERE (NOT [idx] IN (SELECT [hijo] FROM Descomposiciones))"
            modVarTypes.pmt.Ejecutar(sp_cmd)
            sp_cmd = "DELETE * FROM Descomposiciones WHERE (padre > 0) AND (NOT [padre] IN (SELECT [idx] FROM Conceptos))"
            modVarTypes.pmt.Ejecutar(sp_cmd)
            ' In the header pass, a line whose code contains @ is kept only when the line after it
            ' is an ordinary one. Example: @1, @2, A, @3 keeps @2 and A at positions 1 and 2, and
            ' drops @1 and @3.
            auxDsc_raiz = modVarTypes.pmt.Concepto(0).Descomposicion()
            j = 0
            For k As Integer = 0 To auxDsc_raiz.numeroHijos - 1
                idx_concepto_tipo = CType(auxDsc_raiz.data_view.Item(k)("idx"), Long)
                partida_tipo = modVarTypes.pmt.Partida(idx_concepto_tipo)
                idxPadre = CType(auxDsc_raiz.data_view.Item(k)("hijo"), Long)
                cod_concepto_tipo = modVarTypes.pmt.Concepto(idxPadre)
                nueva_codigo = cod_concepto_tipo.GetDataCodigo
                auxDsc = cod_concepto_tipo.Descomposicion
                posicion = 0
                For j = 0 To auxDsc.numeroHijos - 1
                    idx_concepto_tipo = CType(auxDsc.data_view.Item(j)("idx"), Long)
                    partida_tipo = modVarTypes.pmt.Partida(idx_concepto_tipo)
                    idx_concepto = partida_tipo.GetDataLong("hijo")
                    cod_concepto_tipo = modVarTypes.pmt.Concepto(idx_concepto)
                    sCodigo = cod_concepto_tipo.GetDataCodigo
                    If sCodigo.Contains("@") = True Then
                        ' An @ line in last place has nothing after it, so it is always dropped.
                        If j = (auxDsc.numeroHijos - 1) Then
                            partida_tipo.SetDataInteger("modificado", -1)
                        Else
                            ' The look-ahead reads the next row of the same chapter's view.
                            idx_nuevo_concepto = CType(auxDsc.data_view.Item(j + 1)("idx"), Long)
                            partida = modVarTypes.pmt.Partida(idx_nuevo_concepto)
                            idx_concepto = partida.GetDataLong("hijo")
                            cod_concepto_tipo = modVarTypes.pmt.Concepto(idx_concepto)
                            sCodigo = cod_concepto_tipo.GetDataCodigo
                            If sCodigo.Contains("@") = True Then
                                partida_tipo.SetDataInteger("modificado", -1)
                            Else
                                posicion += 1
                                partida_tipo.SetDataLong("posicion", posicion)
                            End If
                        End If
                    Else
                        ' Ordinary lines are always kept and are renumbered together with the
                        ' surviving headers.
                        posicion += 1
                        partida_tipo.SetDataLong("posicion", posicion)
                    End If
                Next
            Next
            modVarTypes.pmt.UpdateDataSet("Descomposiciones")
            modVarTypes.pmt.ClearDataSet("Descomposiciones")
            ' The headers marked in the pass above are deleted, together with the concepts that no
            ' row uses any more.
            sp_cmd = "DELETE FROM Descomposiciones WHERE [modificado]=(-1)"
            modVarTypes.pmt.Ejecutar(sp_cmd)
            sp_cmd = "DELETE * FROM Conceptos WHERE (NOT [idx] IN (SELECT [hijo] FROM Descomposiciones))"
            modVarTypes.pmt.Ejecutar(sp_cmd)
            auxDsc_raiz = modVarTypes.pmt.Concepto(0).Descomposicion()
            j = 0
            ' In the renaming pass, ordinary chapters are recoded C01 to C09 and then C10 onwards,
            ' in order; codes containing @ keep their code and don't advance the counter.
            For k As Integer = 0 To auxDsc_raiz.numeroHijos - 1
                idx_concepto_tipo = CType(auxDsc_raiz.data_view.Item(k)("idx"), Long)
                partida_tipo = modVarTypes.pmt.Partida(idx_concepto_tipo)
                idxPadre = CType(auxDsc_raiz.data_view.Item(k)("hijo"), Long)
                cod_concepto_tipo = modVarTypes.pmt.Concepto(idxPadre)
                nueva_codigo = cod_concepto_tipo.GetDataCodigo
                condiciones = partida_tipo.GetDataString("condiciones")
                If nueva_codigo.Contains("@") = False Then
                    j += 1
                    If j < 10 Then
                        sCodigo = "C0" & j
                    Else
                        sCodigo = "C" & j
                    End If
                Else
                    sCodigo = nueva_codigo
                End If
                cod_concepto_tipo.SetDataString("codigo", sCodigo)
                auxDsc = cod_concepto_tipo.Descomposicion()

                ' Pending line changes are saved before the chapter sum is read.
                modVarTypes.pmt.UpdateDataSet("Descomposiciones")
                ' The chapter total is the sum of its lines rounded to two decimals, and it is
                ' stored as the chapter row's imp_tipo.
                pem = modTools.RoundDec(auxDsc.GetSumaTipo, 2)
                partida_tipo.SetDataDecimal("imp_tipo", pem)

                ' A condition naming ZA or ZB ties the chapter to surfaces 1 and 2; which of them
                ' are positive decides where the cost per m² is written in the options XML.
                If condiciones.Contains("ZA") = True Or condiciones.Contains("ZB") = True Then
                    ' When both surfaces are positive, node 1 receives both surface texts and node
                    ' 2 a combined line. Example: surfaces 40 and 20 with pem 12000 give 60 m² and
                    ' 200 €/m².
                    If CDbl(modVarTypes.superficies(1)) > 0 And CDbl(modVarTypes.superficies(2)) > 0 Then
                        superficie_data = modXML.GetValueXML(modVarTypes.opciones_auto, "SUPERFICIE 1") & vbCrLf & modXML.GetValueXML(modVarTypes.opciones_auto, "SUPERFICIE 2")
                        modXML.SetValueXML(modVarTypes.opciones_auto, "/SUPERFICIES/SUPERFICIE 1/", superficie_data)
                        superficie_sCal = CType(modVarTypes.superficies(1), Decimal) + CType(modVarTypes.superficies(2), Decimal)
                        pc = modTools.RoundDec(pem / superficie_sCal, 2)
                        superficie_data = "           SALÓN + TERRAZA: " & superficie_sCal & "m² (pem = " & pem & " €) (coste por m² = " & pc & " €/m²)"
                        modXML.SetValueXML(modVarTypes.opciones_auto, "/SUPERFICIES/SUPERFICIE 2/", superficie_data)
                    ElseIf CDbl(modVarTypes.superficies(1)) > 0 Then
                        superficieIndex = 1
                        superficie_data = modXML.GetValueXML(modVarTypes.opciones_auto, "SUPERFICIE " & superficieIndex)
                        pc = modTools.RoundDec(pem / modVarTypes.superficies(superficieIndex), 2)
                        superficie_data = superficie_data & " (pem = " & pem & " €) (coste por m² = " & pc & " €/m²)"
                        modXML.SetValueXML(modVarTypes.opciones_auto, "/SUPERFICIES/SUPERFICIE " & superficieIndex & "/", superficie_data)
                    ElseIf CDbl(modVarTypes.superficies(2)) > 0 Then
                        superficieIndex = 2
                        superficie_data = modXML.GetValueXML(modVarTypes.opciones_auto, "SUPERFICIE " & superficieIndex)
                        pc = modTools.RoundDec(pem / modVarTypes.superficies(superficieIndex), 2)
                        superficie_data = superficie_data & " (pem = " & pem & " €) (coste por m² = " & pc & " €/m²)"
                        modXML.SetValueXML(modVarTypes.opciones_auto, "/SUPERFICIES/SUPERFICIE " & superficieIndex & "/", superficie_data)
                    End If
                Else
                    ' Other surfaces are matched by letter using Chr(Asc("A") + index - 1), so
                    ' surface 3 matches ZC, surface 4 matches ZD, and so on.
                    For superficieIndex = 3 To modVarTypes.total_superficies
                        If condiciones.Contains("Z" & (Chr(Asc("A") + superficieIndex - 1))) Then
                            superficie_data = modXML.GetValueXML(modVarTypes.opciones_auto, "SUPERFICIE " & superficieIndex)
                            pc = modTools.RoundDec(pem / modVarTypes.superficies(superficieIndex), 2)
                            superficie_data = superficie_data & " (pem = " & pem & " €) (coste por m² = " & pc & " €/m²)"
                            modXML.SetValueXML(modVarTypes.opciones_auto, "/SUPERFICIES/SUPERFICIE " & superficieIndex & "/", superficie_data)
                        End If
                    Next
                End If
                ' The new chapter codes are saved, and the concept cache is cleared before the
                ' next chapter is read.
                modVarTypes.pmt.UpdateDataSet("Conceptos")
                modVarTypes.pmt.ClearDataSet("Conceptos")
            Next
            modVarTypes.pmt.UpdateDataSet("Descomposiciones")
            modVarTypes.pmt.ClearDataSet("Descomposiciones")

            ' The condition and formula columns and the question tables are dropped only after
            ' every pass has used them, so the saved budget no longer carries them. Trabajos is
            ' dropped only for base types starting with H03.
            modVarTypes.pmt.Ejecutar("ALTER TABLE Descomposiciones DROP [condiciones]")
            modVarTypes.pmt.Ejecutar("ALTER TABLE Descomposiciones DROP [formula]")
            modVarTypes.pmt.Ejecutar("DROP TABLE Preguntas")
            modVarTypes.pmt.Ejecutar("DROP TABLE Calidades")
            If modVarTypes.base_tipo.StartsWith("H03") Then modVarTypes.pmt.Ejecutar("DROP TABLE Trabajos")

            ' generando_automatico is switched off before the options are saved.
            modVarTypes.generando_automatico = False
            frmMain.txtInfo.Text = "Grabando opciones seleccionadas..."
            GrabarOpcionesAutomatico()

            ' Saves and clears all of the budget's data sets through modKernel.
            modKernel.UpdateDataSetPMT()
            modKernel.ClearDataSetPMT()

            frmMain.DesactivarBarraProgreso()

            ' The success flags are set last, only after every step above has run without an
            ' exception.
            modVarTypes.grabar_deshacer = True
            modVarTypes.generacion_correcta = True
        Catch ex As Exception
            modVarTypes.generacion_correcta = False
            AddLog("modTDB.GenerarPresupuestoAutomatico: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the generator's evaluation on a separate budget object, auto_pmt, and returns the sum
    ''' of the kept chapters. It builds no scripts and deletes or renames nothing. A failed download
    ''' or an exception returns 0.
    ''' </summary>
    Public Function CalcularImportePresupuestoAutomatico(ByVal ruta_archivo As String) As Decimal
        Try
            modVarTypes.grabar_deshacer = False
            modVarTypes.generacion_correcta = False
            modVarTypes.generando_automatico = True

            Dim importe_real, pemTotal As Decimal
            Dim cantidad_total As Decimal

            Dim sp_cmd As String
            Dim cmd As OleDbCommand

            Dim condiciones_ini, condiciones_fin As String
            Dim concepto_pemTotal As Decimal

            Dim superficie_data, nueva_codigo As String
            Dim cod_concepto_tipo As clsConcepto
            Dim cod_concepto As clsConcepto
            Dim auxDsc, auxDsc_raiz As clsDescomposicion
            Dim auxDsc_view As DataView
            Dim es_valida As Boolean
            Dim sxml, sCodigo As String
            Dim idx_concepto, idx_concepto_tipo, idxPadre, idx_nuevo_concepto As Long
            Dim pem, tCant As Decimal
            Dim j As Integer
            Dim rev As String
            Dim partida, partida_tipo As clsPartida
            Dim posicion As Integer
            Dim posicion_may As Integer
            Dim preciop_tipo As Decimal
            Dim descr As DataSet
            Dim da As OleDbDataAdapter

            ' Unlike the generator, the developer branch here neither closes the grid nor changes
            ' version_desarrolladores.
            If modVarTypes.version_desarrolladores = True Then
                superficie_data = modVarTypes.pmt.rutaPresupuesto
                modFileManager.CopiarArchivo(superficie_data, ruta_archivo)
                File.SetAttributes(ruta_archivo, FileAttributes.Normal)
            Else
                Dim Url As String
                Url = "http://www.downloads.example/v9/2017/" & modVarTypes.ruta_tipo
                ' Exit Function returns the Decimal default, 0.
                If DescargarArchivo(Url, ruta_archivo) = False Then Exit Function
            End If
            modVarTypes.auto_pmt = New clsPMTv8(ruta_archivo, ruta_archivo)

            ' An empty first answer counts as a surface of 0, as in the generator.
            If modVarTypes.respuestas(0) = "" Then
                cantidad_total = 0
            Else
                cantidad_total = modVarTypes.respuestas(0)
            End If

            sp_cmd = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
            cmd = New OleDbCommand(sp_cmd, modVarTypes.auto_pmt.cnn)
            da = New OleDbDataAdapter(cmd)
            descr = New DataSet
            da.Fill(descr, "Descomposiciones")
            auxDsc_view = New DataView(descr.Tables("Descomposiciones"))

            frmMain.IniciarBarraProgreso(auxDsc_view.Count * 100)
            posicion_may = 0
            For i As Integer = 0 To auxDsc_view.Count - 1
                frmMain.AsignarPorcentajeProgreso(i * 100)

                idx_concepto_tipo = CType(auxDsc_view.Item(i)("idx"), Long)
                partida_tipo = modVarTypes.auto_pmt.Partida(idx_concepto_tipo)
                condiciones_ini = partida_tipo.GetDataString("condiciones")

                If condiciones_ini <> "" Then
                    modVarTypes.error_en_expresion = False
                    pemTotal = partida_tipo.GetDataDecimal("cant_tipo")
                    es_valida = modExpressions.EvaluarExpresionBooleana(condiciones_ini, cantidad_total, pemTotal)
                Else
                    es_valida = True
                End If

                ' Rejected chapters also get imp_tipo 0, because nothing is deleted here and the
                ' total at the end skips rows only by their mark.
                If es_valida = False Then
                    partida_tipo.SetDataInteger("modificado", -1)
                    partida_tipo.SetDataDecimal("imp_tipo", 0)
                Else
                    idxPadre = partida_tipo.GetDataLong("hijo")
                    cod_concepto_tipo = modVarTypes.auto_pmt.Concepto(idxPadre)

                    posicion_may += 1
                    partida_tipo.SetDataLong("posicion", posicion_may)
                    partida_tipo.SetDataDecimal("imp_real", 0)
                    auxDsc = cod_concepto_tipo.Descomposicion()
                    posicion = 0
                    For j = 0 To auxDsc.numeroHijos - 1
                        frmMain.AsignarPorcentajeProgreso(i * 100 + j)

                        idx_concepto_tipo = CType(auxDsc.data_view.Item(j)("idx"), Long)
                        partida = modVarTypes.auto_pmt.Partida(idx_concepto_tipo)
                        idx_concepto = partida.GetDataLong("hijo")
                        cod_concepto = modVarTypes.auto_pmt.Concepto(idx_concepto)
                        rev = partida.GetDataString("formula")
                        condiciones_fin = partida.GetDataString("condiciones")
                        preciop_tipo = cod_concepto.GetDataPrecio
                        tCant = partida.GetDataDecimal("cant_tipo")

                        If condiciones_fin <> "" Then
                            modVarTypes.error_en_expresion = False
                            ' Line conditions are evaluated with the surface and the line's own
                            ' cant_tipo, as in the generator.
                            es_valida = modExpressions.EvaluarExpresionBooleana(condiciones_fin, cantidad_total, tCant)
                            If modVarTypes.error_en_expresion = True Then
                                idx_nuevo_concepto = partida.GetDataLong("padre")
                                idx_concepto = partida.GetDataLong("hijo")
                                nueva_codigo = cod_concepto_tipo.GetDataCodigo
                                sCodigo = cod_concepto.GetDataCodigo
                                sxml = partida.GetDataPosicion
                                MessageBox.Show("Error en expresión booleana: " & condiciones_fin & vbCrLf & " // Capítulo: " & nueva_codigo & vbCrLf & " // Partida: " & sCodigo & vbCrLf & " // Posición (Id): " & sxml, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        Else
                            es_valida = True
                        End If

                        If es_valida = False Then
                            partida.SetDataInteger("modificado", -1)
                            partida.SetDataDecimal("imp_tipo", 0)
                        Else
                            ' The quantity rules match the generator: per-surface quantity rounded
                            ' to two decimals, "=" left unchanged, and "#" counted in whole units.
                            If rev = "" Then
                                tCant = modTools.RoundDec(tCant * cantidad_total, 2)
                            ElseIf rev = "=" Then
                            ElseIf rev = "#" Then
                                tCant = tCant * cantidad_total
                                If tCant > 0 And tCant < 1 Then
                                    tCant = 1
                                Else
                                    tCant = modTools.RoundDec(tCant, 0)
                                End If
                            Else
                                modVarTypes.error_en_expresion = False

                                If rev.StartsWith("#") Then
                                    rev = rev.Substring(1)
                                    ' Unlike the generator, the product is not rounded to two
                                    ' decimals before the whole-unit rule.
                                    tCant = tCant * modExpressions.EvaluarExpresionFormula(rev, cantidad_total, tCant)

                                    If tCant > 0 And tCant < 1 Then
                                        tCant = 1
                                    Else
                                        tCant = modTools.RoundDec(tCant, 0)
                                    End If
                                ElseIf rev.StartsWith("®") Then
                                    rev = rev.Substring(1)
                                    tCant = tCant * modExpressions.EvaluarExpresionFormula(rev, cantidad_total, tCant)

                                    If tCant > 0 And tCant < 1 Then
                                        tCant = 1
                                    Else
                                        tCant = Math.Ceiling(tCant)
                                    End If
                                ElseIf rev.StartsWith("""") Then
                                    ' Quoted text lines get quantity 0, and unlike the generator
                                    ' the concept's resumen is left unchanged.
                                    tCant = 0
                                Else
                                    ' For a plain expression the product stays unrounded; only the
                                    ' amount below is rounded.
                                    tCant = tCant * modExpressions.EvaluarExpresionFormula(rev, cantidad_total, tCant)
                                End If

                                If modVarTypes.error_en_expresion = True Then
                                    nueva_codigo = cod_concepto_tipo.GetDataCodigo
                                    sCodigo = cod_concepto.GetDataCodigo
                                    sxml = partida.GetDataPosicion
                                    MessageBox.Show("Error en expresión aritmética: " & rev & vbCrLf & " // Capítulo: " & nueva_codigo & vbCrLf & " // Partida: " & sCodigo & vbCrLf & " // Posición (Id): " & sxml, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If

                            ' The amount is quantity × unit price rounded to two decimals, the
                            ' same as in the generator.
                            importe_real = modTools.RoundDec(tCant * preciop_tipo, 2)

                            sCodigo = cod_concepto.GetDataCodigo

                            ' Dropped lines also have their quantity and amount set to zero, since
                            ' the rows stay in the file.
                            If sCodigo.Contains("@") = False And tCant = 0 Then
                                partida.SetDataInteger("modificado", -1)
                                partida.SetDataDecimal("cant_tipo", 0)
                                partida.SetDataDecimal("imp_tipo", 0)
                            Else
                                posicion += 1
                                partida.SetDataLong("posicion", posicion)
                                partida.SetDataDecimal("cant_tipo", tCant)
                                partida.SetDataDecimal("imp_tipo", importe_real)
                            End If
                        End If
                        ' Each line's changes are written back straight away, so the chapter sums
                        ' below read the new amounts.
                        modVarTypes.auto_pmt.UpdateDataSet("Descomposiciones")
                    Next
                    modVarTypes.auto_pmt.UpdateDataSet("Conceptos")
                    modVarTypes.auto_pmt.ClearDataSet("Conceptos")
                    My.Application.DoEvents()
                End If
                modVarTypes.auto_pmt.UpdateDataSet("Descomposiciones")
                modVarTypes.auto_pmt.ClearDataSet("Descomposiciones")
                My.Application.DoEvents()
            Next

            frmMain.DesactivarBarraProgreso()

            ' Sums the chapters not marked -1, rounding each chapter's pem to two decimals before
            ' adding it.
            auxDsc_raiz = modVarTypes.auto_pmt.Concepto(0).Descomposicion()
            concepto_pemTotal = 0
            For i As Integer = 0 To auxDsc_raiz.numeroHijos - 1
                idx_concepto_tipo = CType(auxDsc_raiz.data_view.Item(i)("idx"), Long)
                partida_tipo = modVarTypes.auto_pmt.Partida(idx_concepto_tipo)
                If partida_tipo.GetDataInteger("modificado") <> -1 Then
                    idxPadre = CType(auxDsc_raiz.data_view.Item(i)("hijo"), Long)
                    cod_concepto_tipo = modVarTypes.auto_pmt.Concepto(idxPadre)
                    nueva_codigo = cod_concepto_tipo.GetDataCodigo
                    auxDsc = cod_concepto_tipo.Descomposicion()
                    pem = modTools.RoundDec(auxDsc.GetSumaTipo, 2)
                    concepto_pemTotal += pem
                End If
                ' The cached concepts are cleared after each chapter.
                modVarTypes.auto_pmt.ClearDataSet("Conceptos")
            Next

            modVarTypes.auto_pmt.ClearDataSet("Descomposiciones")
            modVarTypes.generando_automatico = False
            frmMain.DesactivarBarraProgreso()

            modVarTypes.grabar_deshacer = True
            modVarTypes.generacion_correcta = True
            Return concepto_pemTotal
        Catch ex As Exception
            modVarTypes.generacion_correcta = False
            AddLog("modTDB.GenerarPresupuestoAutomatico: " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Stores the generation settings in the budget's other data: the esAuto mark, built surface,
    ''' type total, base type, title, cost per m² and the options XML.
    ''' </summary>
    Public Sub GrabarOpcionesAutomatico()
        ''Grabar las opciones escogidas en otros datos
        modVarTypes.pmt.SetOtrosDatos("esAuto", "SI")

        Dim superficie_construida, pemTotal, coste_por_m2 As Decimal
        Dim i As Integer
        ' For H03 bases, the built surface is the sum of surfaces 1 to total_superficies, and the
        ' total used for the cost is totalTipo × 1.15 rounded. Other bases take the surface from
        ' the first answer and use totalTipo as it is.
        If modVarTypes.base_tipo.StartsWith("H03") Then
            superficie_construida = 0
            For i = 1 To modVarTypes.total_superficies
                superficie_construida += modVarTypes.superficies(i)
            Next
            '' grabar en otros la superficie construida y el coste_por_m2
            modVarTypes.pmt.SetOtrosDatos("supConstruida", superficie_construida)
            pemTotal = modTools.RoundDec(modVarTypes.pmt.totalTipo * 1.15, 2)
        Else
            ' The first answer is stored as raw text under supConstruida, and its Decimal
            ' conversion is used for the cost.
            superficie_construida = modTools.TDec(modVarTypes.respuestas(0))
            modVarTypes.pmt.SetOtrosDatos("supConstruida", modVarTypes.respuestas(0))
            pemTotal = modVarTypes.pmt.totalTipo
        End If
        modVarTypes.pmt.SetOtrosDatos("DS", "2")
        ' presupuestoTipo stores plain totalTipo with two decimals, not the figure used for the
        ' cost per m².
        modVarTypes.pmt.SetOtrosDatos("presupuestoTipo", Format(modVarTypes.pmt.totalTipo, "0.00"))
        modVarTypes.pmt.SetOtrosDatos("baseTipo", modVarTypes.base_tipo)
        modVarTypes.pmt.SetOtrosDatos("tituloObra", modVarTypes.pmt.titulo)

        ' Example for H03: totalTipo 100000 with surfaces 60 and 40 gives 115000 / 100 = 1150,00.
        ' A zero surface makes the Decimal division throw, and GenerarPresupuestoAutomatico's
        ' handler then reports a failed generation.
        coste_por_m2 = modTools.RoundDec(pemTotal / superficie_construida, 2)
        modVarTypes.pmt.SetOtrosDatos("costeMetro2", Format(coste_por_m2, "0.00"))
        modVarTypes.pmt.SetOtrosDatos("opciones_auto", modVarTypes.opciones_auto)
    End Sub


    ''' <summary>
    ''' Converts a count of seconds since the start of 1970 to a DateTime. Val reads the leading
    ''' number, so "86400" gives one day after that base date, and text with no leading number gives
    ''' the base date itself.
    ''' </summary>
    Public Function UnixToTime(strUnixTime As String) As DateTime
        Dim dtTime As DateTime = DateAdd(DateInterval.Second, Val(strUnixTime), #1/1/1970#)
        ' One hour is added when the resulting date falls in daylight saving time for the local
        ' zone.
        If dtTime.IsDaylightSavingTime Then
            dtTime = DateAdd(DateInterval.Hour, 1, dtTime)
        End If
        Return dtTime
    End Function
    ''' <summary>
    ''' Text the server returns for a POST of the serial number to url; "<ERROR>" without connection.
    ''' </summary>
    Private Function ConsultarServidor(ByVal url As String) As String
        Try
            Dim peticion As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            ' The serial key is URL-escaped and sent as the only form field.
            Dim cuerpo() As Byte = System.Text.Encoding.UTF8.GetBytes("num_serie=" & Uri.EscapeDataString(GetSetting("NORNEDOR", "CfgUser", "v9Key", "")))
            peticion.Method = "POST"
            peticion.ContentType = "application/x-www-form-urlencoded"
            ' The 15-second timeout applies both to getting the request stream and to getting the
            ' response.
            peticion.Timeout = 15000
            Using flujo As Stream = peticion.GetRequestStream()
                flujo.Write(cuerpo, 0, cuerpo.Length)
            End Using
            Using respuesta As WebResponse = peticion.GetResponse(), lector As New StreamReader(respuesta.GetResponseStream())
                ' The reply is trimmed, so callers compare it without surrounding whitespace or
                ' line breaks.
                Return lector.ReadToEnd.Trim
            End Using
        Catch ex As Exception
            ' Every exception becomes the "<ERROR>" marker that callers test for, and the URL goes
            ' to the log.
            AddLog("modTDB.ConsultarServidor(" & url & "): " & ex.Message)
            Return "<ERROR>"
        End Try
    End Function

    ''' <summary>
    ''' "<2017>" while the automatic budgets of this version are served, "<ERROR>" without connection.
    ''' </summary>
    Public Function GetVersionAutomaticos() As String
        Return ConsultarServidor("http://www.vendor.example/app/web/ver_auto")
    End Function

    ''' <summary>
    ''' The server's notice, HTML-encoded XML with the text in <MSG>.
    ''' </summary>
    Public Function GetMensajeAutomaticos() As String
        Return ConsultarServidor("http://www.vendor.example/app/web/msg_auto")
    End Function

    ''' <summary>
    ''' Asks the server for the latest version ("major.minor.build", as versionActual in modKernel)
    ''' and offers its download page when it is newer. silencioso shows nothing unless there is one.
    ''' </summary>
    Public Sub ComprobarActualizacionesPendientes(ByVal silencioso As Boolean)
        Try
            ' Only major.minor.build is compared; the revision number is left out.
            Dim versionActual As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
            Dim versionServidor As String = ConsultarServidor("http://www.downloads.example/v9/2017/version")
            ' A reply with fewer than three dot-separated parts is treated like a connection error
            ' and is reported only when silencioso is False.
            If versionServidor = "<ERROR>" Or versionServidor.Split("."c).Length < 3 Then
                If Not silencioso Then MessageBox.Show("Error de conexión con el servidor. Inténtelo de nuevo más tarde.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' pendiente_actualizacion is set from the comparison even when the user then declines
            ' the download.
            pendiente_actualizacion = ValorVersion(versionServidor) > ValorVersion(versionActual)
            If pendiente_actualizacion Then
                If MessageBox.Show("Está disponible la versión " & versionServidor & " (tiene instalada la " & versionActual & ")." & vbCrLf & _
                                   "¿Desea descargarla ahora?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Run_Explorer opens the download page.
                    Run_Explorer("http://www.downloads.example/v9/2017/", "", "")
                End If
            ElseIf Not silencioso Then
                MessageBox.Show("Su versión " & versionActual & " está actualizada.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Failures are only logged, whatever the value of silencioso.
            AddLog("modTDB.ComprobarActualizacionesPendientes: " & ex.Message)
        End Try
    End Sub
End Module
