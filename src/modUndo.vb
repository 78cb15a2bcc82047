''' <summary>
''' Replays undo and redo steps of a budget database. Each step is the set of CambiosDH rows that
''' share an id, ordered by subId. NuevoCambio opens a step: it raises numUndo, discards parked redo
''' rows and writes a subId 0 row holding the grid layout, and later rows describe single edits by
''' table, operation and a tagged campos string. RestoreUndo applies each row's inverse, last first,
''' and renames the step to a negative id, where RestoreRedo finds it to replay forwards and rename
''' it back. grabar_deshacer is False while replaying, so replayed edits are not recorded again.
''' </summary>
Module modUndo

    ''' <summary>
    ''' Undoes step numUndo. Trace with three recorded steps, numUndo=3 and numRedo=0: the rows of
    ''' id 3 are replayed and renamed to id -1, and the counters end as numUndo=2 and numRedo=-1.
    ''' Parked redo ids therefore run negative and count up toward 0.
    ''' </summary>
    Public Sub RestoreUndo()

        Try

            ' The wait cursor and progress bar are turned on here and must be turned off on every
            ' exit path: the normal end, the backup branch's early Exit Sub and the Catch.
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            ' Turned off so the edits made while replaying do not reach NuevoCambio as new steps;
            ' every exit path below sets it back to True.
            grabar_deshacer = False

            'Preservamos los cambios
            UpdateDataSetPMT()
            ' Pending CambiosDH rows are written to the database and the in-memory table is
            ' emptied, so the fill below loads from the database only the rows of this step.
            pmt.UpdateDataSet("CambiosDH")
            pmt.ClearDataSet("CambiosDH")


            'Rescatamos la operación
            pmt.FillDataSet("CambiosDH", "SELECT * FROM CambiosDH WHERE [id]=" & numUndo)
            ' subId 0 is the state row written by NuevoCambio; it is left out here and read later
            ' by RecuperarEstadoDH. Sorting by subId descending applies the inverses in reverse of
            ' the recorded order, so the last edit of the step is undone first.
            Dim operaciones() As DataRow = pmt.dataset.Tables("CambiosDH").Select("[id]=" & numUndo & " AND [subId]>0", "subId DESC")


            ' Lowered before the loop because the backup branch reads numRedo inside
            ' RestoreUndoBackupPMT as the id of the redo row it writes. Example: 0 becomes -1, the
            ' id this step will carry once undone.
            numRedo -= 1

            'Ejecutamos
            Dim i, n As Integer
            Dim data_row As DataRow

            For n = 0 To operaciones.Length - 1

                data_row = operaciones(n)

                ' Each operation is answered with its inverse. A modification gets its previous
                ' value back, a deletion recreates the record, an addition deletes it, and a
                ' position shift gets the opposite shift.
                Select Case CInt(data_row("operacion"))
                    Case dhMODIFICAR 'Modificar
                        RestoreUndoModificar(data_row)
                    Case dhACTUALIZAR
                        RestoreUndoActualizar(data_row)
                    Case dhELIMINAR 'Eliminar
                        RestoreUndoEliminar(data_row)
                    Case dhTRUNCAR 'Truncar
                        RestoreUndoTruncar(data_row)
                    Case dhAÑADIR  'Añadir registro
                        RestoreEliminarRegistro(data_row)
                    ' An increase of positions is undone by a decrease and the reverse, so
                    ' constants and handlers are crossed over here, unlike in RestoreRedo.
                    Case dhDECREMENTAR_POSICIONES  'Incrementar posiciones
                        RestoreIncrementarPosiciones(data_row)
                    Case dhINCREMENTAR_POSICIONES  'Decrementar posiciones
                        RestoreDecrementarPosiciones(data_row)
                    ' A whole-file step replaces and reloads the open budget, so the rest of this
                    ' method no longer applies. RestoreUndoBackupPMT sets numUndo and writes the
                    ' redo row itself, which is why this branch returns without renaming ids or
                    ' restoring the grid layout.
                    Case dhBACKUP_PMT
                        RestoreUndoBackupPMT(data_row)
                        grabar_deshacer = True
                        frmMain.DesactivarBarraProgreso()
                        frmMain.Cursor = Cursors.Default
                        Exit Sub
                End Select

                ' Called once per replayed operation, before the next handler runs. Some handlers
                ' edit data set rows, while others write straight to the database through
                ' pmt.Ejecutar or OleDb commands.
                UpdateDataSetPMT()

            Next

            'Recuperamos el estado de la DH 
            RecuperarEstadoDH(numUndo, numRedo)

            'Actualizamos el ID
            pmt.Ejecutar("UPDATE CambiosDH SET [id]=" & numRedo & " WHERE [id]=" & numUndo)
            'Vaciamos la tabla de cambios
            pmt.ClearDataSet("CambiosDH")

            'Actualizmos numUndo
            numUndo -= 1

            ' By this point the rows of the step carry id numRedo and numUndo has been lowered.
            ' When no step is left to undo, undo and save are switched off; redo is always
            ' available after an undo.
            If numUndo = 0 Then
                frmMain.tsbDeshacer.Enabled = False
                frmMain.mnuEditUndo.Enabled = False

                frmMain.tsbGuardar.Enabled = False
            End If

            frmMain.tsbRehacer.Enabled = True
            frmMain.mnuEditRedo.Enabled = True

            grabar_deshacer = True


            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' On any failure the history is abandoned. Both counters go to 0 and the undo, redo
            ' and save controls are disabled, so no further replay runs over a step that may be
            ' half applied.
            numUndo = 0
            numRedo = 0
            frmMain.tsbDeshacer.Enabled = False
            frmMain.tsbRehacer.Enabled = False
            frmMain.mnuEditRedo.Enabled = False
            frmMain.mnuEditUndo.Enabled = False
            frmMain.tsbGuardar.Enabled = False

            ' Recording resumes even after a failure, so later edits still open new steps.
            grabar_deshacer = True

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The exception text goes to the log while the user only sees a generic message.
            AddLog("modUndo.RestoreUndo: " & ex.Message)
            MessageBox.Show("Se produjo un error al ejecutar la operación. Consulte al servicio técnico.")
        End Try

    End Sub

    ''' <summary>
    ''' Counts calls in numSU. Once more than 100 have been counted, it writes the pending CambiosDH
    ''' rows to the database and empties the in-memory table. Starting from 0, calls 1 to 101 only
    ''' increment; call 102 sees 101, flushes and resets to 0. A flush therefore happens every 102
    ''' calls.
    ''' </summary>
    Public Sub LimpiarDeshacer()
        'Si la numSU >100 guardamos los cambios y limpiamos la tabla de deshacer
        If numSU > 100 Then
            pmt.UpdateDataSet("CambiosDH")
            pmt.ClearDataSet("CambiosDH")
            numSU = 0
        Else
            numSU += 1
        End If
    End Sub

    ''' <summary>
    ''' Replays the step parked at id numRedo, mirroring RestoreUndo. Trace with numUndo=2 and
    ''' numRedo=-1: the rows with id -1 are applied in recorded order and renamed to id 3, and the
    ''' counters end as numUndo=3 and numRedo=0, which disables redo.
    ''' </summary>
    Public Sub RestoreRedo()

        Try

            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            grabar_deshacer = False


            'Preservamos los cambios
            UpdateDataSetPMT()
            ' Pending CambiosDH rows are written before the fill. The Select below filters by id,
            ' so other rows still held in the in-memory table are not replayed.
            pmt.UpdateDataSet("CambiosDH")


            'Rescatamos la operación
            pmt.FillDataSet("CambiosDH", "SELECT * FROM CambiosDH WHERE [id]=" & numRedo)
            ' Ascending subId replays the edits in the order they were first made.
            Dim operaciones() As DataRow = pmt.dataset.Tables("CambiosDH").Select("[id]=" & numRedo & " AND [subId]>0", "subId")


            ' Raised before the loop because RestoreRedoBackupPMT reads numUndo as the already
            ' advanced value.
            numUndo += 1

            'Ejecutamos
            Dim n, i As Integer
            Dim data_row As DataRow

            For n = 0 To operaciones.Length - 1

                data_row = operaciones(n)

                ' Redo applies the recorded operation itself: the new value, the deletion, the
                ' creation or the same shift direction. A deletion is replayed through
                ' RestoreEliminarRegistro, the routine that also undoes an addition.
                Select Case CInt(data_row("operacion"))
                    Case dhMODIFICAR 'Modificar
                        RestoreRedoModificar(data_row)
                    Case dhACTUALIZAR
                        RestoreRedoActualizar(data_row)
                    Case dhELIMINAR 'Eliminar
                        RestoreEliminarRegistro(data_row)
                    Case dhTRUNCAR 'Truncar
                        RestoreRedoTruncar(data_row)
                    Case dhAÑADIR  'Añadir
                        RestoreRedoAñadir(data_row)
                    Case dhINCREMENTAR_POSICIONES  'Incrementar posiciones
                        RestoreIncrementarPosiciones(data_row)
                    Case dhDECREMENTAR_POSICIONES  'Decrementar posiciones
                        RestoreDecrementarPosiciones(data_row)
                    ' Whole-file step. RestoreRedoBackupPMT sets both counters and renames ids
                    ' itself, so the method leaves early with recording re-enabled and the busy
                    ' indicators off.
                    Case dhBACKUP_PMT
                        RestoreRedoBackupPMT(data_row)
                        grabar_deshacer = True
                        frmMain.DesactivarBarraProgreso()
                        frmMain.Cursor = Cursors.Default
                        Exit Sub
                End Select


                ' Same per-operation call as in RestoreUndo, between one replayed edit and the
                ' next.
                UpdateDataSetPMT()

            Next

            'Recuperamos el estado de la DH 
            RecuperarEstadoDH(numRedo, numUndo)

            'Actualizamos el ID
            pmt.Ejecutar("UPDATE CambiosDH SET [id]=" & numUndo & " WHERE [id]=" & numRedo)
            'Vaciamos la tabla de cambios
            pmt.ClearDataSet("CambiosDH")

            'Actualizamos numRedo
            numRedo += 1

            ' numRedo counts up from a negative value, and reaching 0 means no parked step is
            ' left. Example: a single undone step had id -1, and after this redo numRedo is 0.
            If numRedo = 0 Then
                frmMain.tsbRehacer.Enabled = False
                frmMain.mnuEditRedo.Enabled = False
            End If

            ' After a redo there is always a step to undo again, so undo and save are enabled
            ' without a condition.
            frmMain.tsbGuardar.Enabled = True
            frmMain.tsbDeshacer.Enabled = True
            frmMain.mnuEditUndo.Enabled = True


            grabar_deshacer = True

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            ' On failure numUndo is reset and every history and save control is disabled;
            ' recording resumes below.
            numUndo = 0
            frmMain.tsbDeshacer.Enabled = False
            frmMain.tsbRehacer.Enabled = False
            frmMain.mnuEditRedo.Enabled = False
            frmMain.mnuEditUndo.Enabled = False
            frmMain.tsbGuardar.Enabled = False

            grabar_deshacer = True

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            AddLog("modUndo.RestoreRedo: " & ex.Message)
            MessageBox.Show("Se produjo un error al ejecutar la operación. Consulte al servicio técnico.")
        End Try

    End Sub

    ''' <summary>
    ''' Puts back one field of one record. campos holds the record idx, the field name under "campo"
    ''' and its previous value under "anterior". The field name picks the typed setter, so each name
    ''' must sit in the list matching its column type. A field or table not listed is ignored
    ''' without error.
    ''' </summary>
    Public Sub RestoreUndoModificar(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        'Recuperamos los datos
        Dim campo As String = GetValueXML(campos, "campo")
        ' Kept as text and converted per field below; RestoreRedoModificar reads the new value
        ' from "valor" in the same way.
        Dim valor As String = GetValueXML(campos, "anterior")

        Select Case tabla

            Case "Conceptos"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim concepto As clsConcepto = pmt.Concepto(idx)

                ' "precio" is decimal, the counters "uso" and "prof" are integers and "idx" is a
                ' Long; every other listed field is stored as text.
                Select Case campo
                    Case "precio"
                        concepto.SetDataDecimal(campo, TDec(valor))
                    Case "codigo", "ud", "textocorto", _
                         "tipo", "adjuntos", "resumen", "info", "formato", _
                         "textolargo"
                        concepto.SetDataString(campo, valor)
                    Case "uso", "prof"
                        concepto.SetDataInteger(campo, TInt(valor))
                    Case "idx"
                        concepto.SetDataLong(campo, CLng(valor))
                End Select

            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim partida As clsPartida = pmt.Partida(idx)

                ' Descomposiciones fields by setter: percentages, notes and cc codes as text;
                ' quantities, factor and amounts as decimals; modificado, position and cg codes as
                ' integers; parent and child concept ids as Long.
                Select Case campo
                    '-Números decimales
                    Case "porcentaje", "desv_tipo", _
                         "notas", "cc1", "cc2", "cc3", "cc4"
                        partida.SetDataString(campo, valor)
                    Case "cant_tipo", "cant_real", "cant_cert", _
                         "factor", _
                         "imp_tipo", "imp_real", "imp_cert"
                        partida.SetDataDecimal(campo, TDec(valor))
                    '-Enteros
                    Case "modificado", "posicion", _
                         "cg1", "cg2", "cg3", "cg4"
                        partida.SetDataInteger(campo, TInt(valor))
                    Case "hijo", "padre"
                        partida.SetDataLong(campo, CLng(valor))
                End Select


            ' LineasMedicion and LineasCertificacion use the same field names and setters, and
            ' RestoreRedoModificar repeats these lists.
            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaM = pmt.LineaM(idx)

                Select Case campo
                    Case "descripcion", "adjuntos"
                        linea.SetDataString(campo, valor)
                    Case "ud", "longitud", _
                         "anchura", "altura", "parcial"
                        linea.SetDataDecimal(campo, TDec(valor))
                    Case "tipo", "modificado", _
                         "posicion"
                        linea.SetDataInteger(campo, TInt(valor))
                End Select

            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaC = pmt.LineaC(idx)

                Select Case campo
                    Case "descripcion", "adjuntos"
                        linea.SetDataString(campo, valor)
                    Case "ud", "longitud", _
                         "anchura", "altura", "parcial"
                        linea.SetDataDecimal(campo, TDec(valor))
                    Case "tipo", "modificado", _
                         "posicion"
                        linea.SetDataInteger(campo, TInt(valor))
                End Select



        End Select

    End Sub

    ''' <summary>
    ''' Restores a whole record at once from the "anterior" payload, a packed sequence of field
    ''' values. GetCampo reads the first value and GetRestoCampos drops it, so each pair of calls
    ''' moves one value forward. The order below must match the order the payload was written in, or
    ''' every later field shifts by one. SetDatos is called after the datos structure is filled.
    ''' </summary>
    Public Sub RestoreUndoActualizar(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Conceptos"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim concepto As clsConcepto = pmt.Concepto(idx)
                Dim payload As String = GetValueXML(campos, "anterior")

                ' The Conceptos payload holds 15 values, from codigo to formato. precio goes
                ' through TDec, the two capitulo flags through CBool, and profundidad and uso
                ' through CInt.
                With concepto
                    .datos.codigo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.textocorto = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.resumen = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.textolargo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.precio = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.es_capitulo = CBool(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.contiene_subcapitulos = CBool(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.tipo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.profundidad = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.uso = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.observaciones = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.info = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.formato = GetCampo(payload)
                End With

                concepto.SetDatos()

            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim partida As clsPartida = pmt.Partida(idx)
                Dim payload As String = GetValueXML(campos, "anterior")

                ' 19 values: seven decimals for quantities, factor and amounts, then modificado,
                ' three text fields, four cc texts and four cg integers. RestoreUndoEliminar and
                ' RestoreRedoActualizar read the same layout.
                With partida
                    .datos.cantidad_tipo = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cantidad_real = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cantidad_cert = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.factor = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_tipo = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_real = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_cert = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.porcentaje = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.desv_tipo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.observaciones = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc1 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc2 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc3 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc4 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cg1 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg2 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg3 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg4 = CInt(GetCampo(payload))

                End With

                partida.SetDatos()


            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaM = pmt.LineaM(idx)
                Dim payload As String = GetValueXML(campos, "anterior")

                ' The line payload holds 9 values, from tipo to adjuntos; LineasCertificacion
                ' below uses the identical layout.
                With linea
                    .datos.tipo = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.descripcion = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.longitud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.anchura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.altura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.parcial = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                End With

                linea.SetDatos()

            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaC = pmt.LineaC(idx)
                Dim payload As String = GetValueXML(campos, "anterior")

                With linea
                    .datos.tipo = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.descripcion = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.longitud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.anchura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.altura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.parcial = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                End With

                linea.SetDatos()


        End Select

    End Sub

    ''' <summary>
    ''' Opens a gap among siblings by moving every position from posicion upward one place. Siblings
    ''' are rows sharing a padre in Descomposiciones, or a partida in the two line tables. Example:
    ''' positions 1, 2, 3 with posicion 2 become 1, 3, 4, leaving slot 2 free.
    ''' </summary>
    Public Sub RestoreIncrementarPosiciones(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Descomposiciones"
                Dim idx_padre As Long = GetValueXML(campos, "padre")
                ' The >= in the UPDATE includes the row at posicion itself, so it moves too.
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                'Incrementamos las posiciones
                pmt.Ejecutar("UPDATE Descomposiciones SET [posicion]=[posicion] + 1 WHERE [padre]=" & idx_padre & " AND [posicion]>=" & posicion)

            Case "LineasMedicion"
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                'Incrementamos las posiciones
                pmt.Ejecutar("UPDATE LineasMedicion SET [posicion]=[posicion] + 1 WHERE [partida]=" & idx_partida & " AND [posicion]>=" & posicion)

            Case "LineasCertificacion"
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                'Incrementamos las posiciones
                pmt.Ejecutar("UPDATE LineasCertificacion SET [posicion]=[posicion] + 1 WHERE [partida]=" & idx_partida & " AND [posicion]>=" & posicion)

        End Select

    End Sub

    ''' <summary>
    ''' Closes a gap by moving every sibling strictly after posicion one place back. Example: 1, 3,
    ''' 4 with posicion 2 become 1, 2, 3. The strict &gt; here against &gt;= in
    ''' RestoreIncrementarPosiciones makes the two exact inverses for the same posicion.
    ''' </summary>
    Public Sub RestoreDecrementarPosiciones(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Descomposiciones"
                Dim idx_padre As Long = GetValueXML(campos, "padre")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                'Decrementamos las posiciones
                pmt.Ejecutar("UPDATE Descomposiciones SET [posicion]=[posicion] - 1 WHERE padre=" & idx_padre & " AND [posicion]>" & posicion)

            Case "LineasMedicion"
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                'Decrementamos las posiciones
                pmt.Ejecutar("UPDATE LineasMedicion SET [posicion]=[posicion] - 1 WHERE partida=" & idx_partida & " AND [posicion]>" & posicion)

            Case "LineasCertificacion"
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                'Decrementamos las posiciones
                pmt.Ejecutar("UPDATE LineasCertificacion SET [posicion]=[posicion] - 1 WHERE partida=" & idx_partida & " AND [posicion]>" & posicion)

        End Select

    End Sub

    ''' <summary>
    ''' Brings a deleted record back from the values saved in campos. A deleted concept keeps its
    ''' attachments and folder under the negated idx, so restoring it flips them back. Deleted
    ''' partidas and lines are recreated with their original idx, parent and position, then refilled
    ''' from the "datos" payload.
    ''' </summary>
    Public Sub RestoreUndoEliminar(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Conceptos"
                Dim idx As Long = GetValueXML(campos, "idx")
                ' Counts rows with this idx directly in the database; the concept is created only
                ' when none exists, so the restore adds no duplicate idx.
                Dim rdr As New OleDb.OleDbCommand("SELECT COUNT(*) AS total FROM Conceptos WHERE [idx]=" & idx, pmt.cnn)

                If CInt(rdr.ExecuteScalar) = 0 Then
                    pmt.CrearConcepto(idx)
                End If

                Dim concepto As clsConcepto = pmt.Concepto(idx)
                Dim codigo As String = GetValueXML(campos, "codigo")
                ' Text fields and price are restored only when the saved codigo is non-empty. The
                ' capitulo flags, tipo, depth and use count below are set in every case.
                If codigo <> "" Then
                    concepto.SetDataString("codigo", codigo)
                    concepto.SetDataString("ud", GetValueXML(campos, "ud"))
                    concepto.SetDataString("textocorto", GetValueXML(campos, "textocorto"))
                    concepto.SetDataString("textolargo", GetValueXML(campos, "textolargo"))
                    concepto.SetDataString("resumen", GetValueXML(campos, "resumen"))
                    concepto.SetDataDecimal("precio", TDec(GetValueXML(campos, "precio")))
                    concepto.SetDataString("adjuntos", GetValueXML(campos, "adjuntos"))
                    concepto.SetDataString("observaciones", GetValueXML(campos, "observaciones"))
                    concepto.SetDataString("info", GetValueXML(campos, "info"))
                    concepto.SetDataString("formato", GetValueXML(campos, "formato"))
                End If
                ' esCap and conSC go through CBool, and prof and uso through CInt. A value that is
                ' not boolean or numeric text raises an exception, which ends in the caller's
                ' Catch.
                concepto.SetDataBoolean("esCap", CBool(GetValueXML(campos, "esCap")))
                concepto.SetDataBoolean("conSC", CBool(GetValueXML(campos, "conSC")))
                concepto.SetDataString("tipo", GetValueXML(campos, "tipo"))
                concepto.SetDataInteger("prof", CInt(GetValueXML(campos, "prof")))
                concepto.SetDataInteger("uso", CInt(GetValueXML(campos, "uso")))

                'Cambiamos el concepto al que hacen referencia los adjuntos
                Dim consulta As String = "UPDATE Adjuntos SET id_concepto=" & idx & " WHERE id_concepto=-" & idx
                ' The reverse of RestoreEliminarRegistro. Example with idx 57: attachment rows
                ' with id_concepto -57 point at 57 again.
                pmt.Ejecutar(consulta)

                'Cambiamos el nombre de la carpeta de archivos
                Dim ruta As String = pmt.rutaAdjuntos & "\-" & idx
                ' The folder rutaAdjuntos\-57 is renamed to 57, matching the ids just restored.
                RenombrarCarpeta(ruta, idx.ToString)

            ' The attachment row is still in the database, with its id_concepto negated by
            ' RestoreEliminarRegistro. It is read into a local DataSet, apart from pmt.dataset,
            ' and its id is multiplied by -1 to find the owning concept.
            Case "Adjuntos"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim id_referencia As Long = GetValueXML(campos, "id_referencia")
                Dim consulta As String = "SELECT * FROM Adjuntos WHERE [idx]=" & idx
                Dim rdr As New OleDb.OleDbCommand(consulta, pmt.cnn)
                Dim da As New OleDb.OleDbDataAdapter(rdr)
                Dim ds As New DataSet
                da.Fill(ds, "Adjuntos")
                Dim view As New DataView(ds.Tables("Adjuntos"))

                'Recuperamos los datos del adjunto a eliminar
                Dim id_concepto As Long = -1 * CLng(view(0).Item("id_concepto"))
                Dim posicion As Integer = view(0).Item("posicion")
                Dim nombre_archivo As String = view(0).Item("nombre_archivo").ToString
                Dim titulo As String = view(0).Item("titulo").ToString
                Dim url As String = view(0).Item("url").ToString

                'Rescatamos el concepto y añadimos los adjuntos
                If Not pmt.ExisteConcepto(id_concepto) Then
                    ' Without the owning concept the attachment is not re-added and the method
                    ' returns.
                    Exit Sub
                End If

                Dim concepto As clsConcepto = pmt.Concepto(id_concepto)

                ' A titulo of "#" is re-added from its name alone with no folder path; any other
                ' entry needs the path of its file on disk.
                If titulo = "#" Then
                    concepto.AñadirArchivoAdjunto(id_concepto, nombre_archivo, posicion, "#", "")
                Else
                    'Si pertenece al mismo concepto en el que se elimino, hemos de descomponer la ruta
                    Dim ruta_archivo As String
                    ' When the concept owned the file itself, the file is looked for in the
                    ' negated folder rutaAdjuntos\-id_concepto; otherwise in the folder of the
                    ' referenced concept. Example: id 8 referencing 8 reads ...\-8\name, and id 8
                    ' referencing 3 reads ...\3\name.
                    If id_concepto = id_referencia Then
                        ruta_archivo = pmt.rutaAdjuntos & "\-" & id_concepto & "\" & nombre_archivo
                    Else
                        ruta_archivo = pmt.rutaAdjuntos & "\" & id_referencia & "\" & nombre_archivo
                    End If

                    concepto.AñadirArchivoAdjunto(id_referencia, ruta_archivo, posicion, titulo, url)
                End If


            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim idx_padre As Long = GetValueXML(campos, "padre")
                Dim idx_hijo As Long = GetValueXML(campos, "hijo")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                Dim payload As String = GetValueXML(campos, "datos")

                ' The partida is recreated under its saved idx, parent, child and position before
                ' its values are loaded, so the key it had before deletion is reused.
                pmt.CrearPartida(idx, idx_padre, idx_hijo, posicion)
                Dim partida As clsPartida = pmt.Partida(idx)

                With partida
                    .datos.cantidad_tipo = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cantidad_real = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cantidad_cert = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.factor = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_tipo = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_real = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_cert = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = TInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.porcentaje = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.desv_tipo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.observaciones = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc1 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc2 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc3 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc4 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cg1 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg2 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg3 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg4 = CInt(GetCampo(payload))
                End With

                ' Called after all 19 values are loaded into datos, as in RestoreUndoActualizar.
                partida.SetDatos()

            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                ' Lines are recreated at their saved position within their partida, then refilled
                ' from the 9-value payload below.
                pmt.CrearLineaM(idx, idx_partida, posicion)
                Dim linea As clsLineaM = pmt.LineaM(idx)

                Dim payload As String = GetValueXML(campos, "datos")
                With linea
                    .datos.tipo = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.descripcion = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.longitud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.anchura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.altura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.parcial = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                End With

                linea.SetDatos()
            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                pmt.CrearLineaC(idx, idx_partida, posicion)
                Dim linea As clsLineaC = pmt.LineaC(idx)

                Dim payload As String = GetValueXML(campos, "datos")
                With linea
                    .datos.tipo = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.descripcion = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.longitud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.anchura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.altura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.parcial = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                End With

                linea.SetDatos()
        End Select

    End Sub

    ''' <summary>
    ''' Reattaches the lines of a partida that a truncation detached by negating their partida id.
    ''' Example with partida 12: rows with partida -12 are set back to 12.
    ''' </summary>
    Public Sub RestoreUndoTruncar(ByRef data_row As DataRow)
        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "LineasMedicion"
                Dim partida As Long = GetValueXML(campos, "partida")
                pmt.Ejecutar("UPDATE LineasMedicion SET [partida]=" & partida & " WHERE [partida]=" & partida * -1)

            Case "LineasCertificacion"
                Dim partida As Long = GetValueXML(campos, "partida")
                pmt.Ejecutar("UPDATE LineasCertificacion SET [partida]=" & partida & " WHERE [partida]=" & partida * -1)
        End Select
    End Sub

    ''' <summary>
    ''' Detaches the lines again: rows with partida 12 take -12, so they leave the partida without
    ''' being deleted, and RestoreUndoTruncar can bring them back.
    ''' </summary>
    Public Sub RestoreRedoTruncar(ByRef data_row As DataRow)
        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "LineasMedicion"
                Dim partida As Long = GetValueXML(campos, "partida")
                'Cambiamos el signo del idx de la partida
                pmt.Ejecutar("UPDATE LineasMedicion SET [partida]=" & (partida * -1) & " WHERE [partida]=" & partida)

            Case "LineasCertificacion"
                Dim partida As Long = GetValueXML(campos, "partida")
                'Cambiamos el signo del idx de la partida
                pmt.Ejecutar("UPDATE LineasCertificacion SET [partida]=" & (partida * -1) & " WHERE [partida]=" & partida)
        End Select
    End Sub

    ''' <summary>
    ''' Copies CambiosDH into HistoricoDeshacer by dropping the copy, recreating it with SELECT INTO
    ''' and adding the primary key on idx, since SELECT INTO copies data but not keys.
    ''' </summary>
    Public Sub GuardarHistoricoDeshacer()

        pmt.Ejecutar("DROP TABLE HistoricoDeshacer")
        pmt.Ejecutar("SELECT * INTO HistoricoDeshacer FROM CambiosDH")
        pmt.Ejecutar("ALTER TABLE HistoricoDeshacer ADD PRIMARY KEY(idx)")

    End Sub

    ''' <summary>
    ''' Replaces CambiosDH wholesale with HistoricoDeshacer in the same three steps. Both backup
    ''' restore routines call this after AbrirPresupuesto, so the history comes from the file just
    ''' opened.
    ''' </summary>
    Public Sub RecuperarDeshacerHistorico()

        pmt.Ejecutar("DROP TABLE CambiosDH")
        pmt.Ejecutar("SELECT * INTO CambiosDH FROM HistoricoDeshacer")
        pmt.Ejecutar("ALTER TABLE CambiosDH ADD PRIMARY KEY(idx)")

    End Sub

    ''' <summary>
    ''' Undoes a whole-file step. It backs up the current file, saves through the File Save menu,
    ''' closes the main grid, copies the file named in campos over the original path and reopens it,
    ''' then reloads the history. Finally it writes a new redo row that points at the backup just
    ''' made, so RestoreRedo can return to the state that was left.
    ''' </summary>
    Public Sub RestoreUndoBackupPMT(ByRef data_row As DataRow)
        Dim campos As String = data_row("campos").ToString

        ' Counters are copied before the file is reopened and are set from these copies afterward,
        ' not from whatever values the reload leaves.
        Dim num_undo_ As Integer = numUndo
        Dim num_redo_ As Integer = numRedo

        'Conservamos los parámetros actuales
        Dim ruta_presupuesto As String = pmt.rutaOriginal
        ' rutaOriginal is the path that is overwritten and reopened; rutaPresupuesto is the path
        ' handed to BackupArchivo.
        Dim ruta_pmt As String = pmt.rutaPresupuesto

        'Hacemos un backup del archivo actual
        Dim url_backup As String = BackupArchivo(pmt.titulo, ruta_pmt, False, True)

        'Preparamos el resto de parámetros del hisotrico
        Dim ruta_origen As String = GetValueXML(campos, "ruta")

        'Guardamos
        frmMain.mnuFileSave.PerformClick()
        ' The main grid is closed before the file beneath it is replaced.
        frmGrid1.Close()

        'Restauramos el archivo
        CopiarArchivo(ruta_origen, ruta_presupuesto)


        'Recargamos el proyecto anterior
        AbrirPresupuesto(ruta_presupuesto)

        'Actualizamos el historico
        'Activamos el contador de undos (no si undos, puesto que yo ya estoy en el punto de restauración)
        RecuperarDeshacerHistorico()
        ' numUndo drops by one for the step just undone. numRedo was already lowered by
        ' RestoreUndo and is the id the new row takes. Example: numUndo 5 and numRedo 0 before the
        ' undo give 4 and -1 here, and the row below gets id -1.
        numUndo = num_undo_ - 1
        numRedo = num_redo_

        ' The redo row's campos holds only the backup path, in the tagged form that
        ' RestoreRedoBackupPMT reads back with GetValueXML.
        campos = "<ruta>" & url_backup & "</ruta>"

        ' idx_deshacer supplies the unique idx key and is advanced after use, as in NuevoCambio.
        Dim idx_deshacer As Long = pmt.idx_deshacer
        Dim data_row_ As DataRow
        data_row_ = pmt.dataset.Tables("CambiosDH").NewRow
        data_row_.BeginEdit()
        data_row_.Item("idx") = idx_deshacer
        data_row_.Item("id") = numRedo
        data_row_.Item("tabla") = "CambiosDH"
        data_row_.Item("operacion") = dhBACKUP_PMT
        data_row_.Item("campos") = campos
        ' subId 1 lets the row pass RestoreRedo's subId>0 filter. No subId 0 state row is written,
        ' since the backup branch returns before RecuperarEstadoDH would read one.
        data_row_.Item("subId") = 1
        data_row_.EndEdit()
        pmt.dataset.Tables("CambiosDH").Rows.Add(data_row_)

        pmt.idx_deshacer += 1

        'Guardamos los datos
        pmt.UpdateDataSet("CambiosDH")
        ' The new row was written to the database on the line before, and the in-memory table is
        ' now emptied.
        pmt.ClearDataSet("CambiosDH")

        ' Undo stays available only while steps remain; redo is enabled because the row just
        ' written can be replayed.
        frmMain.tsbDeshacer.Enabled = numUndo > 0
        frmMain.mnuEditUndo.Enabled = numUndo > 0

        frmMain.tsbRehacer.Enabled = True
        frmMain.mnuEditRedo.Enabled = True

    End Sub

    ''' <summary>
    ''' Mirrors RestoreUndoBackupPMT for redo: the current file is backed up, saved and replaced by
    ''' the file named in campos, reopened, and the history reloaded. Unlike the undo side it writes
    ''' no new row; it renames an existing id instead.
    ''' </summary>
    Public Sub RestoreRedoBackupPMT(ByRef data_row As DataRow)
        Dim campos As String = data_row("campos").ToString

        Dim num_undo_ As Integer = numUndo
        Dim num_redo_ As Integer = numRedo

        'Conservamos los parámetros actuales
        Dim ruta_presupuesto As String = pmt.rutaOriginal
        Dim ruta_pmt As String = pmt.rutaPresupuesto

        'Hacemos un backup del archivo actual
        Dim url_backup As String = BackupArchivo(pmt.titulo, ruta_pmt, False, True)

        'Preparamos el resto de parámetros del hisotrico
        Dim ruta_origen As String = GetValueXML(campos, "ruta")

        'Guardamos
        frmMain.mnuFileSave.PerformClick()
        frmGrid1.Close()

        'Restauramos el archivo
        CopiarArchivo(ruta_origen, ruta_presupuesto)

        'Recargamos el proyecto anterior
        AbrirPresupuesto(ruta_presupuesto)

        'Actualizamos el historico
        'Activamos el contador de undos (no si undos, puesto que yo ya estoy en el punto de restauración)
        RecuperarDeshacerHistorico()
        ' numUndo was already raised by RestoreRedo, and numRedo moves one toward 0. Example:
        ' numUndo 4 and numRedo -1 before the redo give 5 and 0 here.
        numUndo = num_undo_
        numRedo = num_redo_ + 1

        'Actualizamos el idx del último backup en CambiosDH (-1 para compensar la recarga del presupuesto)
        pmt.Ejecutar("UPDATE CambiosDH SET [id]=" & numUndo - 1 & " WHERE [id]=" & numRedo - 1)
        ' With those numbers, the UPDATE on the line before renames id -1 to id 4, one below each
        ' counter, and then the in-memory table is emptied.
        pmt.ClearDataSet("CambiosDH")

        frmMain.tsbDeshacer.Enabled = True
        frmMain.mnuEditUndo.Enabled = True

        ' Redo stays enabled only while numRedo is still negative, that is, while parked steps
        ' remain; in the example numRedo 0 disables it.
        frmMain.tsbRehacer.Enabled = (numRedo < 0)
        frmMain.mnuEditRedo.Enabled = (numRedo < 0)

    End Sub

    ''' <summary>
    ''' Reapplies one field change, reading the new value from "valor". The table and field dispatch
    ''' repeats the lists of RestoreUndoModificar, with unlisted tables and fields ignored.
    ''' </summary>
    Public Sub RestoreRedoModificar(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        'Recuperamos los datos
        Dim campo As String = GetValueXML(campos, "campo")
        Dim valor As String = GetValueXML(campos, "valor")

        Select Case tabla

            Case "Conceptos"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim concepto As clsConcepto = pmt.Concepto(idx)

                Select Case campo
                    Case "precio"
                        concepto.SetDataDecimal(campo, TDec(valor))
                    Case "codigo", "ud", "textocorto", _
                         "tipo", "adjuntos", "info", "formato", _
                         "resumen", "textolargo"
                        concepto.SetDataString(campo, valor)
                    Case "uso", "prof"
                        concepto.SetDataInteger(campo, TInt(valor))
                    Case "idx"
                        concepto.SetDataLong(campo, CLng(valor))
                End Select

            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim partida As clsPartida = pmt.Partida(idx)

                Select Case campo
                    '-Números decimales
                    Case "porcentaje", "desv_tipo", _
                         "notas", "cc1", "cc2", "cc3", "cc4"
                        partida.SetDataString(campo, valor)
                    Case "cant_tipo", "cant_real", "cant_cert", _
                         "factor", _
                         "imp_tipo", "imp_real", "imp_cert"
                        partida.SetDataDecimal(campo, TDec(valor))
                    '-Enteros
                    Case "modificado", "posicion", _
                         "cg1", "cg2", "cg3", "cg4"
                        partida.SetDataInteger(campo, CInt(valor))
                    Case "hijo", "padre"
                        partida.SetDataLong(campo, CLng(valor))
                End Select


            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaM = pmt.LineaM(idx)

                Select Case campo
                    Case "descripcion", "adjuntos"
                        linea.SetDataString(campo, valor)
                    Case "ud", "longitud", _
                         "anchura", "altura", "parcial"
                        linea.SetDataDecimal(campo, TDec(valor))
                    Case "tipo", "modificado", _
                         "posicion"
                        linea.SetDataInteger(campo, TInt(valor))
                End Select

            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaC = pmt.LineaC(idx)

                Select Case campo
                    Case "descripcion", "adjuntos"
                        linea.SetDataString(campo, valor)
                    Case "ud", "longitud", _
                         "anchura", "altura", "parcial"
                        linea.SetDataDecimal(campo, TDec(valor))
                    Case "tipo", "modificado", _
                         "posicion"
                        linea.SetDataInteger(campo, TInt(valor))
                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Rewrites a whole record from the "datos" payload, the new values. It uses the same layouts
    ''' as RestoreUndoActualizar: 15 values for concepts, 19 for partidas and 9 for either kind of
    ''' line.
    ''' </summary>
    Public Sub RestoreRedoActualizar(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Conceptos"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim concepto As clsConcepto = pmt.Concepto(idx)
                Dim payload As String = GetValueXML(campos, "datos")

                With concepto
                    .datos.codigo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.textocorto = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.resumen = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.textolargo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.precio = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.es_capitulo = CBool(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.contiene_subcapitulos = CBool(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.tipo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.profundidad = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.uso = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.observaciones = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.info = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.formato = GetCampo(payload)
                End With

                concepto.SetDatos()

            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim partida As clsPartida = pmt.Partida(idx)
                Dim payload As String = GetValueXML(campos, "datos")

                With partida
                    .datos.cantidad_tipo = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cantidad_real = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cantidad_cert = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.factor = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_tipo = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_real = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.importe_cert = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.porcentaje = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.desv_tipo = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.observaciones = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc1 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc2 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc3 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cc4 = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.cg1 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg2 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg3 = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.cg4 = CInt(GetCampo(payload))
                End With

                partida.SetDatos()


            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaM = pmt.LineaM(idx)
                Dim payload As String = GetValueXML(campos, "datos")

                With linea
                    .datos.tipo = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.descripcion = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.longitud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.anchura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.altura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.parcial = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                End With

                linea.SetDatos()

            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaC = pmt.LineaC(idx)
                Dim payload As String = GetValueXML(campos, "datos")

                With linea
                    .datos.tipo = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.descripcion = GetCampo(payload)
                    payload = GetRestoCampos(payload)
                    .datos.ud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.longitud = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.anchura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.altura = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.parcial = TDec(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.modificado = CInt(GetCampo(payload))
                    payload = GetRestoCampos(payload)
                    .datos.adjuntos = GetCampo(payload)
                End With

                linea.SetDatos()

        End Select

    End Sub


    ''' <summary>
    ''' Recreates an added record with only its key and placement: the concept idx; the partida's
    ''' idx, parent, child and position; or the line's idx, partida and position. No field values
    ''' are set here.
    ''' </summary>
    Public Sub RestoreRedoAñadir(ByRef data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Conceptos"
                Dim idx As Long = GetValueXML(campos, "idx")

                ' The recorded idx is reused, so the record gets back the key it had when first
                ' added.
                pmt.CrearConcepto(idx)

            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim padre As Long = GetValueXML(campos, "padre")
                Dim hijo As Long = GetValueXML(campos, "hijo")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                pmt.CrearPartida(idx, padre, hijo, posicion)
            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                pmt.CrearLineaM(idx, idx_partida, posicion)
            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim idx_partida As Long = GetValueXML(campos, "partida")
                Dim posicion As Integer = GetValueXML(campos, "posicion")
                pmt.CrearLineaC(idx, idx_partida, posicion)
        End Select

    End Sub


    ''' <summary>
    ''' Removes a record; it undoes an addition and redoes a deletion. Attachments are parked rather
    ''' than erased: their rows take the negated concept id, which RestoreUndoEliminar flips back.
    ''' Concept, partida and line rows are marked deleted in the data set.
    ''' </summary>
    Public Sub RestoreEliminarRegistro(ByVal data_row As DataRow)

        Dim tabla As String = data_row("tabla").ToString
        Dim campos As String = data_row("campos").ToString

        Select Case tabla

            Case "Conceptos"
                'Comprobamos si el concepto está vacío
                Dim idx As Long = GetValueXML(campos, "idx")
                ' The concept's row is deleted only if it is present in the database; the
                ' attachment and folder renaming below runs either way.
                Dim cmd As New OleDb.OleDbCommand("SELECT COUNT(*) AS total FROM Conceptos WHERE [idx]=" & idx, pmt.cnn)

                If CInt(cmd.ExecuteScalar) > 0 Then
                    Dim concepto As clsConcepto = pmt.Concepto(idx)
                    concepto.data_row.Delete()
                End If

                'Cambiamos el concepto al que hacen referencia los adjuntos
                Dim consulta As String = "UPDATE Adjuntos SET id_concepto=-" & idx & " WHERE id_concepto=" & idx
                ' Example with idx 57: attachment rows with id_concepto 57 take -57, and folder
                ' ...\57 is renamed -57, the form RestoreUndoEliminar expects.
                pmt.Ejecutar(consulta)

                'Cambiamos el nombre de la carpeta de archivos
                Dim ruta As String = pmt.rutaAdjuntos & "\" & idx
                RenombrarCarpeta(ruta, "-" & idx.ToString)

            Case "Adjuntos"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim id_referencia As Long = GetValueXML(campos, "id_referencia")
                Dim consulta As String = "SELECT * FROM Adjuntos WHERE [idx]=" & idx
                Dim rdr As New OleDb.OleDbCommand(consulta, pmt.cnn)
                Dim da As New OleDb.OleDbDataAdapter(rdr)
                Dim ds As New DataSet
                da.Fill(ds, "Adjuntos")
                Dim view As New DataView(ds.Tables("Adjuntos"))
                ' Read before the row is changed, so the original positive id_concepto and
                ' position are still available below.
                Dim id_concepto As Long = view(0).Item("id_concepto")
                Dim posicion As Integer = view(0).Item("posicion")

                ' The row takes the negated concept id, as a deleted concept's attachments do,
                ' which is where RestoreUndoEliminar looks for it.
                Dim negar As New OleDb.OleDbCommand("UPDATE Adjuntos SET [id_concepto]=? WHERE [idx]=?", pmt.cnn)
                ' OleDb parameters are positional, so they must be added in the order of the ?
                ' marks in the command text.
                negar.Parameters.AddWithValue("@id_concepto", -id_concepto)
                negar.Parameters.AddWithValue("@idx", idx)
                negar.ExecuteNonQuery()

                'Borramos el archivo
                If id_concepto = id_referencia Then
                    ' The file and its .thumb.jpg thumbnail are deleted from disk only when the
                    ' attachment's concept equals id_referencia; an attachment referenced from
                    ' another concept leaves that concept's file in place.
                    Dim nombre_archivo As String = view(0).Item("nombre_archivo").ToString
                    Dim ruta As String = pmt.rutaAdjuntos & "\" & id_referencia & "\" & nombre_archivo
                    EliminarArchivo(ruta)
                    If ExisteArchivo(ruta & ".thumb.jpg") Then
                        EliminarArchivo(ruta & ".thumb.jpg")
                    End If
                End If

                'Actualizamos las posiciones de los adjuntos
                consulta = "SELECT idx, posicion FROM Adjuntos WHERE  [id_concepto]=" & id_concepto & " AND [posicion]>" & posicion & ";"
                ' Later siblings move one place back to close the gap. Example: positions 1, 2, 3
                ' with 2 removed leave 3 renumbered to 2. The query uses the original positive id,
                ' so the parked row itself is not among them.
                rdr = New OleDb.OleDbCommand(consulta, pmt.cnn)
                da = New OleDb.OleDbDataAdapter(rdr)
                ds = New DataSet
                da.Fill(ds, "Adjuntos")
                view = New DataView(ds.Tables("Adjuntos"))

                Dim i, new_pos As Integer
                For i = 0 To view.Count - 1
                    idx = view(i).Item("idx")
                    new_pos = CInt(view(i).Item("posicion")) - 1
                    pmt.SetPosicionAdjunto(idx, new_pos)
                Next

                ' The Adjuntos table of the data set is written back and then cleared.
                pmt.UpdateDataSet("Adjuntos")
                pmt.ClearDataSet("Adjuntos")


            Case "Descomposiciones"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim partida As clsPartida = pmt.Partida(idx)
                ' Delete marks the DataRow as deleted; the database row is removed when the table
                ' is written back through its adapter.
                partida.data_row.Delete()

            Case "LineasMedicion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaM = pmt.LineaM(idx)
                linea.data_row.Delete()
            Case "LineasCertificacion"
                Dim idx As Long = GetValueXML(campos, "idx")
                Dim linea As clsLineaC = pmt.LineaC(idx)
                linea.data_row.Delete()
        End Select
    End Sub

    ''' <summary>
    ''' Restores the window layout saved in the subId 0 row of step idDH: the route globals, which
    ''' grids are open, each grid's top row and current cell, and which window has focus. Each
    ''' grid's entry is the text "/TopRow/Row/Col/" built by NuevoCambio, or "/" when that grid was
    ''' closed.
    ''' </summary>
    Public Sub RecuperarEstadoDH(ByVal idDH As Integer, ByVal nuevoId As Integer)

        'Recuperamos los datos del DH
        Dim data_row As DataRow = pmt.dataset.Tables("CambiosDH").Select("[id]=" & idDH & "AND [subId]=0")(0)
        If data_row Is Nothing Then
            Exit Sub
        End If

        Dim campos As String = data_row("campos").ToString
        Dim idx As Integer
        Dim activeGrid As String = GetValueXML(campos, "activeGrid")
        ' The route globals are overwritten before any grid is redrawn, so the ActualizarVista
        ' calls below run with the routes of the recorded moment.
        ruta_grid1 = GetValueXML(campos, "rutaGrid1")
        ruta_grid2 = GetValueXML(campos, "rutaGrid2")
        ruta_pos1 = GetValueXML(campos, "rutaPos1")
        ruta_pos2 = GetValueXML(campos, "rutaPos2")
        Dim rejilla1 As String = GetValueXML(campos, "rejilla1")
        Dim rejilla2 As String = GetValueXML(campos, "rejilla2")
        Dim rejillaM As String = GetValueXML(campos, "rejillaM")
        Dim rejillaC As String = GetValueXML(campos, "rejillaC")

        ' The first node is read as the top row. GetRightRoute drops it, and the first and last
        ' nodes of the remainder are passed to ActualizarVista. By NuevoCambio's layout these are
        ' Row and Col. Example: "/10/14/3/" gives top row 10, then "/14/3/" gives 14 and 3.
        Dim top_row As Integer = GetFirstNode(rejilla1)
        rejilla1 = GetRightRoute(rejilla1)
        idx = GetFirstNode(rejilla1)
        Dim row As Integer = GetLastNode(rejilla1)

        'Grid Principal
        frmGrid1.ActualizarVista(idx, row)
        frmGrid1.FlexGrid.TopRow = top_row

        'Grid Auxiliar
        If rejilla2 <> "/" Then
            ' A saved "/" means the auxiliary grid was closed when the step was recorded, so it is
            ' closed now if open. Otherwise it is shown and positioned the same way as the main
            ' grid.
            frmGrid2.Show()
            top_row = GetFirstNode(rejilla2)
            rejilla2 = GetRightRoute(rejilla2)
            idx = GetFirstNode(rejilla2)
            row = GetLastNode(rejilla2)
            frmGrid2.ActualizarVista(idx, row)
            frmGrid2.FlexGrid.TopRow = top_row
        Else
            If isOpen("frmGrid2") Then
                frmGrid2.Close()
            End If
        End If

        'Grid Mediciones
        If rejillaM <> "/" Then
            ' The measurement grid follows the same rule: shown and positioned from its entry, or
            ' closed when the entry is "/".
            frmGridM.Show()
            top_row = GetFirstNode(rejillaM)
            rejillaM = GetRightRoute(rejillaM)
            idx = GetFirstNode(rejillaM)
            row = GetLastNode(rejillaM)
            frmGridM.ActualizarVista(idx, row)
            frmGridM.FlexGrid.TopRow = top_row
        Else
            If isOpen("frmGridM") Then
                frmGridM.Close()
            End If
        End If

        'Grid Certificaciones
        If rejillaC <> "/" Then
            ' The certification grid follows the same rule as the other two optional grids.
            frmGridC.Show()
            top_row = GetFirstNode(rejillaC)
            rejillaC = GetRightRoute(rejillaC)
            idx = GetFirstNode(rejillaC)
            row = GetLastNode(rejillaC)
            frmGridC.ActualizarVista(idx, row)
            frmGridC.FlexGrid.TopRow = top_row
        Else
            If isOpen("frmGridC") Then
                frmGridC.Close()
            End If
        End If

        ' Window placement is arranged once every grid has been shown or closed.
        ColocarGrids()

        'Desplazamos el foco al grid activo
        Select Case activeGrid
            ' Focus goes to the window named in activeGrid, the rejilla_activa text passed to
            ' NuevoCambio; an unlisted name leaves focus where it is.
            Case "frmGrid1"
                frmGrid1.Focus()
                frmGrid1.FlexGrid.Focus()
            Case "frmGrid2"
                frmGrid2.Focus()
                frmGrid2.FlexGrid.Focus()
            Case "frmGridM"
                frmGridM.Focus()
                frmGridM.FlexGrid.Focus()
            Case "frmGridC"
                frmGridC.Focus()
                frmGridC.FlexGrid.Focus()
            Case "frmLongText"
                frmLongText.Show()
                frmLongText.Focus()
            Case "frmNotes"
                frmNotes.Show()
                frmNotes.Focus()
        End Select

    End Sub

    ''' <summary>
    ''' Called when an edit is about to be recorded. An empty rejilla_activa only marks the budget
    ''' modified. Any other value starts a step: counters move, the redo branch is discarded, a
    ''' backup may be taken, and a subId 0 row holding the current window layout is written.
    ''' </summary>
    Public Sub NuevoCambio(ByVal rejilla_activa As String)

        ' While RestoreUndo or RestoreRedo is replaying, grabar_deshacer is False and nothing is
        ' recorded.
        If Not grabar_deshacer Then Exit Sub

        If rejilla_activa = "" Then 'Sólo lo ponemos a True en los cambios en los que se creó el grid pero no se modificó nada
            presupuesto_modificado = True
            frmMain.tsbGuardar.Enabled = True
        Else
            frmMain.tsbDeshacer.Enabled = True
            frmMain.mnuEditUndo.Enabled = True

            ' numMove counts steps for the backup rule below. numUndo becomes the new step's id,
            ' and numRedo 0 drops the redo branch.
            numMove += 1
            numUndo += 1
            numRedo = 0

            frmMain.tsbRehacer.Enabled = False
            frmMain.mnuEditRedo.Enabled = False

            'Borramos cualquier undo que restins en este nodo del arbol
            Dim filas() As DataRow
            Dim fila As DataRow

            ' Parked redo steps have negative ids and can no longer be replayed once a new step
            ' starts, so their rows are marked deleted in the data set.
            pmt.FillDataSet("CambiosDH", "SELECT * FROM CambiosDH WHERE [id]<0")
            filas = pmt.dataset.Tables("CambiosDH").Select("[id]<0")
            Dim i, total_filas As Integer
            For i = 0 To filas.Length - 1
                fila = filas(i)
                fila.Delete()
            Next

            'Borramos todas las filas del siguiente undo (por si fuéramos undo después de deshacer algún cambio)
            pmt.FillDataSet("CambiosDH", "SELECT * FROM CambiosDH WHERE [id]=" & numUndo + 1)
            ' Rows already carrying the id after the new step (numUndo + 1) are marked deleted
            ' too. Example: numUndo goes from 2 to 3 and rows of id 4 are dropped.
            filas = pmt.dataset.Tables("CambiosDH").Select("[id]=" & numUndo + 1)
            For i = 0 To filas.Length - 1
                fila = filas(i)
                fila.Delete()
            Next

            'Si han pasado más de 29 minutos desde el último backup, hacemos uno nuevo
            Dim ahora As DateTime = Now
            ' Backup rule by minutes since hora_backup. Over 29 minutes, back up at once; over 14
            ' with numMove above 40, also at once; otherwise start the backup timer. Example: 20
            ' minutes with 41 moves backs up now, while 20 minutes with 10 moves starts the timer.
            Dim tiempo_transcurrido As TimeSpan = ahora.Subtract(hora_backup)
            Dim minutos_transcurridos As Double = tiempo_transcurrido.TotalMinutes
            If minutos_transcurridos > 29 Then
                BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, True)
            Else
                If minutos_transcurridos > 14 Then
                    'Y ha habido más de 40 cambios, hacemos un backup inmediato
                    If numMove > 40 Then
                        BackupArchivo(pmt.titulo, pmt.rutaPresupuesto, False, True)
                    Else
                        frmGrid1.tmrBackup.Start()
                    End If
                Else
                    frmGrid1.tmrBackup.Start()
                End If
            End If

            presupuesto_modificado = True
            frmMain.tsbGuardar.Enabled = True

            'Generamos el XML con los cambios de campos
            Dim campos_anterior As String
            ' Main grid position as "/TopRow/Row/Col/". The other grids use the same form, or "/"
            ' when closed, which is the layout RecuperarEstadoDH parses.
            campos_anterior = "/" & frmGrid1.FlexGrid.TopRow & "/" & frmGrid1.FlexGrid.Row.ToString & "/" & frmGrid1.FlexGrid.Col & "/"

            Dim campos_actual As String
            If isOpen("frmGrid2") Then
                campos_actual = "/" & frmGrid2.FlexGrid.TopRow & "/" & frmGrid2.FlexGrid.Row.ToString & "/" & frmGrid2.FlexGrid.Col & "/"
            Else
                campos_actual = "/"
            End If

            Dim campos_actualM As String
            If isOpen("frmGridM") Then
                campos_actualM = "/" & frmGridM.FlexGrid.TopRow & "/" & frmGridM.FlexGrid.Row.ToString & "/" & frmGridM.FlexGrid.Col & "/"
            Else
                campos_actualM = "/"
            End If

            Dim campos_actualC As String
            If isOpen("frmGridC") Then
                campos_actualC = "/" & frmGridC.FlexGrid.TopRow & "/" & frmGridC.FlexGrid.Row.ToString & "/" & frmGridC.FlexGrid.Col & "/"
            Else
                campos_actualC = "/"
            End If


            Dim payload As String = ""
            ' The tag names must match the ones RecuperarEstadoDH reads back with GetValueXML; a
            ' tag renamed on one side only comes back empty or missing on the other.
            payload &= XMLTag("rutaGrid1", ruta_grid1)
            payload &= XMLTag("rutaPos1", ruta_pos1)
            payload &= XMLTag("rutaGrid2", ruta_grid2)
            payload &= XMLTag("rutaPos2", ruta_pos2)
            payload &= XMLTag("activeGrid", rejilla_activa)
            payload &= XMLTag("rejilla1", campos_anterior)
            payload &= XMLTag("rejilla2", campos_actual)
            payload &= XMLTag("rejillaM", campos_actualM)
            payload &= XMLTag("rejillaC", campos_actualC)
            ' idx_deshacer is the unique key of CambiosDH rows and is advanced after each row
            ' added.
            Dim idx As Long = pmt.idx_deshacer
            Dim data_row As DataRow
            data_row = pmt.dataset.Tables("CambiosDH").NewRow
            data_row.BeginEdit()
            data_row.Item("idx") = idx
            data_row.Item("id") = numUndo
            data_row.Item("operacion") = dhRECUPERAR_ESTADO
            data_row.Item("campos") = payload
            ' subId 0 marks the state row: the subId>0 filters leave it out of replay, and
            ' RecuperarEstadoDH reads it.
            data_row.Item("subId") = 0
            data_row.EndEdit()
            pmt.dataset.Tables("CambiosDH").Rows.Add(data_row)

            pmt.idx_deshacer += 1
            ' numDH_subId is reset to 1, the next subId after this state row.
            numDH_subId = 1

        End If

    End Sub

End Module
