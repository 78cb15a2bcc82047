' A partial part of frmGrid1 that keeps the main grid and its companion windows in step after the
' user moves, deletes or transforms lines. ActualizarArchivosRecientes moves the open budget's
' path to the top of a most-recently-used list, which is held in archivos_recientes, stored in
' settings and mirrored in frmMain's menu items. Each ActualizarX method checks that a child
' window is open before it reads the shared id_linea_actual and redraws or blanks that window.
' EliminarSeleccion and the Transformar menu handler change the selected rows through pmt. They
' then refresh this grid and any open child windows.
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the current file to the front of the recent-files list. Each shifted entry is saved to
    ''' the NORNEDOR RecenFiles settings and shown in the matching frmMain menu item.
    ''' </summary>
    Public Sub ActualizarArchivosRecientes()
        ' Any exception is only logged through AddLog and not rethrown, so settings or menu items
        ' may end up partly shifted.
        Try
            Dim claveArch As String
            Dim rutaArch As String = pmt.rutaOriginal

            ' The developer build keeps four slots under keys des0 to des3, and the normal build
            ' keeps ten slots under keys 0 to 9. Both branches use the same shift-down logic.
            If version_desarrolladores Then
                '------Archivos recientes para desarrollo------
                If rutaArch <> archivos_recientes(0) Then
                    If rutaArch <> archivos_recientes(1) Then
                        If rutaArch <> archivos_recientes(2) Then

                            ' Shifts run from the highest slot to the lowest, so each entry is
                            ' read before the shift above it overwrites it.
                            claveArch = archivos_recientes(2)
                            ' Empty slots are not copied, saved or shown, so an unused slot stays
                            ' hidden in the menu.
                            If claveArch <> "" Then
                                SaveSetting("NORNEDOR", "RecenFiles", "des3", claveArch)
                                archivos_recientes(3) = claveArch
                                frmMain.mnuFileRecent3.Visible = True
                                frmMain.mnuFileRecent3.Text = claveArch
                            End If
                        End If

                        claveArch = archivos_recientes(1)
                        If claveArch <> "" Then
                            SaveSetting("NORNEDOR", "RecenFiles", "des2", claveArch)
                            archivos_recientes(2) = claveArch
                            frmMain.mnuFileRecent2.Visible = True
                            frmMain.mnuFileRecent2.Text = claveArch
                        End If
                    End If

                    claveArch = archivos_recientes(0)
                    If claveArch <> "" Then
                        SaveSetting("NORNEDOR", "RecenFiles", "des1", claveArch)
                        archivos_recientes(1) = claveArch
                        frmMain.mnuFileRecent1.Visible = True
                        frmMain.mnuFileRecent1.Text = claveArch
                    End If

                    ' The current path always goes to slot 0 and is always saved and shown, even
                    ' when it is empty.
                    claveArch = rutaArch
                    SaveSetting("NORNEDOR", "RecenFiles", "des0", claveArch)
                    archivos_recientes(0) = claveArch
                    frmMain.mnuFileRecent0.Visible = True
                    frmMain.mnuFileRecent0.Text = claveArch
                End If
            Else
                '-----------Archivos recientes (10)-----------
                If rutaArch <> archivos_recientes(0) Then
                    If rutaArch <> archivos_recientes(1) Then
                        If rutaArch <> archivos_recientes(2) Then
                            If rutaArch <> archivos_recientes(3) Then
                                If rutaArch <> archivos_recientes(4) Then
                                    If rutaArch <> archivos_recientes(5) Then
                                        If rutaArch <> archivos_recientes(6) Then
                                            If rutaArch <> archivos_recientes(7) Then
                                                If rutaArch <> archivos_recientes(8) Then

                                                    ' The shift into slot 9 happens only when the path
                                                    ' matched none of slots 0 to 8. Slot 9's previous
                                                    ' entry is simply overwritten, which keeps the list
                                                    ' at ten items.
                                                    claveArch = archivos_recientes(8)
                                                    If claveArch <> "" Then
                                                        SaveSetting("NORNEDOR", "RecenFiles", "9", claveArch)
                                                        archivos_recientes(9) = claveArch
                                                        ' The full path is put in the tooltip only when it
                                                        ' is longer than 40 characters. Shorter paths get no
                                                        ' new tooltip here.
                                                        If claveArch.Length > 40 Then
                                                            frmMain.mnuFileRecent9.ToolTipText = claveArch
                                                        End If
                                                        frmMain.mnuFileRecent9.Visible = True
                                                        frmMain.mnuFileRecent9.Text = claveArch
                                                    End If
                                                End If

                                                claveArch = archivos_recientes(7)
                                                If claveArch <> "" Then
                                                    SaveSetting("NORNEDOR", "RecenFiles", "8", claveArch)
                                                    archivos_recientes(8) = claveArch
                                                    If claveArch.Length > 40 Then
                                                        frmMain.mnuFileRecent8.ToolTipText = claveArch
                                                    End If
                                                    frmMain.mnuFileRecent8.Visible = True
                                                    frmMain.mnuFileRecent8.Text = claveArch
                                                End If
                                            End If

                                            claveArch = archivos_recientes(6)
                                            If claveArch <> "" Then
                                                SaveSetting("NORNEDOR", "RecenFiles", "7", claveArch)
                                                archivos_recientes(7) = claveArch
                                                If claveArch.Length > 40 Then
                                                    frmMain.mnuFileRecent7.ToolTipText = claveArch
                                                End If
                                                frmMain.mnuFileRecent7.Visible = True
                                                frmMain.mnuFileRecent7.Text = claveArch
                                            End If
                                        End If

                                        claveArch = archivos_recientes(5)
                                        If claveArch <> "" Then
                                            SaveSetting("NORNEDOR", "RecenFiles", "6", claveArch)
                                            archivos_recientes(6) = claveArch
                                            If claveArch.Length > 40 Then
                                                frmMain.mnuFileRecent6.ToolTipText = claveArch
                                            End If
                                            frmMain.mnuFileRecent6.Visible = True
                                            frmMain.mnuFileRecent6.Text = claveArch
                                        End If
                                    End If

                                    claveArch = archivos_recientes(4)
                                    If claveArch <> "" Then
                                        SaveSetting("NORNEDOR", "RecenFiles", "5", claveArch)
                                        archivos_recientes(5) = claveArch
                                        If claveArch.Length > 40 Then
                                            frmMain.mnuFileRecent5.ToolTipText = claveArch
                                        End If
                                        frmMain.mnuFileRecent5.Visible = True
                                        frmMain.mnuFileRecent5.Text = claveArch
                                    End If
                                End If

                                claveArch = archivos_recientes(3)
                                If claveArch <> "" Then
                                    SaveSetting("NORNEDOR", "RecenFiles", "4", claveArch)
                                    archivos_recientes(4) = claveArch
                                    If claveArch.Length > 40 Then
                                        frmMain.mnuFileRecent4.ToolTipText = claveArch
                                    End If
                                    frmMain.mnuFileRecent4.Visible = True
                                    frmMain.mnuFileRecent4.Text = claveArch
                                End If
                            End If

                            claveArch = archivos_recientes(2)
                            If claveArch <> "" Then
                                SaveSetting("NORNEDOR", "RecenFiles", "3", claveArch)
                                archivos_recientes(3) = claveArch
                                If claveArch.Length > 40 Then
                                    frmMain.mnuFileRecent3.ToolTipText = claveArch
                                End If
                                frmMain.mnuFileRecent3.Visible = True
                                frmMain.mnuFileRecent3.Text = claveArch
                            End If
                        End If

                        claveArch = archivos_recientes(1)
                        If claveArch <> "" Then
                            SaveSetting("NORNEDOR", "RecenFiles", "2", claveArch)
                            archivos_recientes(2) = claveArch
                            If claveArch.Length > 40 Then
                                frmMain.mnuFileRecent2.ToolTipText = claveArch
                            End If
                            frmMain.mnuFileRecent2.Visible = True
                            frmMain.mnuFileRecent2.Text = claveArch
                        End If
                    End If

                    claveArch = archivos_recientes(0)
                    If claveArch <> "" Then
                        SaveSetting("NORNEDOR", "RecenFiles", "1", claveArch)
                        archivos_recientes(1) = claveArch
                        If claveArch.Length > 40 Then
                            frmMain.mnuFileRecent1.ToolTipText = claveArch
                        End If
                        frmMain.mnuFileRecent1.Visible = True
                        frmMain.mnuFileRecent1.Text = claveArch
                    End If

                    ' This is written after all the shifts, because slot 0 had to be read first to
                    ' fill slot 1.
                    claveArch = rutaArch
                    SaveSetting("NORNEDOR", "RecenFiles", "0", claveArch)
                    archivos_recientes(0) = claveArch
                    If claveArch.Length > 40 Then
                        frmMain.mnuFileRecent0.ToolTipText = claveArch
                    End If
                    frmMain.mnuFileRecent0.Visible = True
                    frmMain.mnuFileRecent0.Text = claveArch

                End If
            End If

        Catch ex As Exception
            ' The log message carries the method name so the failure can be found in the log.
            AddLog("frmGrid1.ActualizarArchivosRecientes: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Points frmGrid2 at the decomposition of the current main-grid row, or blanks frmGrid2 when
    ''' there is no current line.
    ''' </summary>
    Public Sub ActualizarDescomposicion()
        If Not isOpen("frmGrid2") Then Exit Sub

        If FlexGrid.GetDataDisplay(FlexGrid.Row, "codigo") = "" Then 'Es linea de totales ó mensaje vacío
        End If

        ' The route strings are wrapped in slashes, so a row whose hijo is 57 gives "/57/". The
        ' route is built from the row's own hijo and posicion as a one-level route.
        If id_linea_actual > 0 Then
            ruta_grid2 = "/" & FlexGrid.GetData(FlexGrid.Row, "hijo").ToString & "/" ' No tengo en cuenta si esAlternativo
            ruta_pos2 = "/" & FlexGrid.GetData(FlexGrid.Row, "posicion").ToString & "/"
            ' The view is redrawn from row 2, the first data row below the header and base rows,
            ' in column 0.
            frmGrid2.ActualizarVista(2, 0)
        Else
            ' The "/-1/" route acts as a no-selection marker, and the grid and its level-up panel
            ' are hidden rather than emptied.
            ruta_grid2 = "/-1/"
            ruta_pos2 = "/-1/"
            frmGrid2.FlexGrid.Visible = False
            frmGrid2.flpSubirNivel.Visible = False
            frmGrid2.Text = "Descomposición"
        End If
    End Sub

    ''' <summary>
    ''' This follows the same pattern as ActualizarDescomposicion for the measurement window. The
    ''' cursor is placed on the descripcion column.
    ''' </summary>
    Public Sub ActualizarLineasMedicion()
        If Not isOpen("frmGridM") Then Exit Sub
        If id_linea_actual > 0 Then
            frmGridM.ActualizarVista(2, frmGridM.FlexGrid.Cols("descripcion").Index)
        Else
            frmGridM.FlexGrid.Visible = False
            frmGridM.flpSubirNivel.Visible = False
            frmGridM.Text = "Lineas de medición"
        End If
    End Sub

    ''' <summary>
    ''' This is the certification counterpart. It relies on id_linea_actual being set by the caller
    ''' before the call.
    ''' </summary>
    Public Sub ActualizarLineasCertificacion()
        If Not isOpen("frmGridC") Then Exit Sub
        If id_linea_actual > 0 Then
            frmGridC.ActualizarVista(2, frmGridC.FlexGrid.Cols("descripcion").Index)
        Else
            frmGridC.FlexGrid.Visible = False
            frmGridC.flpSubirNivel.Visible = False
            frmGridC.Text = "Lineas de certificación"
        End If
    End Sub

    ''' <summary>
    ''' Deletes every selected data row and its partida. The preguntar argument only matters when
    ''' the confPreguntarSupr user setting is "SI". When confirmed, it saves the change state,
    ''' deletes bottom-up, renumbers positions and refreshes every open window.
    ''' </summary>
    Public Sub EliminarSeleccion(ByVal preguntar As Boolean)
        Dim i, fila_eliminada As Integer
        Dim codigo As String
        Dim idLinea, hijo As Long
        Dim continuar As Boolean = True

        ' The last grid row is never deletable: it is deselected here, and both loops stop at
        ' Rows.Count - 2.
        FlexGrid.Rows(FlexGrid.Rows.Count - 1).Selected = False

        If FlexGrid.Rows.Selected.Count = 0 Then Exit Sub

        If FlexGrid.Rows.Selected.Count = 1 Then
            ' A single selection sitting on that last row means there is nothing to delete.
            If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then Exit Sub
            If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "") = "SI" Then
                codigo = FlexGrid.GetDataDisplay(FlexGrid.Row, "codigo")
                ' For one row, the prompt is skipped when the row has no codigo, so such rows are
                ' deleted without asking.
                If codigo <> "" Then 'Esto solo ocurre por el momento con el elemento ROOT (y alternativas)
                    If preguntar Then
                        If MessageBox.Show("Va a eliminar un registro. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            continuar = False
                        End If
                    End If
                End If
            End If
        Else
            If GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "") = "SI" Then
                If preguntar Then
                    If MessageBox.Show("Va a eliminar " & FlexGrid.Rows.Selected.Count & " registros. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        continuar = False
                    End If
                End If
            End If
        End If

        If continuar Then
            ' The form is disabled during deletion so the user cannot edit rows while they are
            ' being removed.
            frmMain.ActivarBarraProgreso()
            frmMain.Cursor = Cursors.WaitCursor
            Me.Enabled = False

            ' NuevoCambio runs before any change is made, so the state it records is the one
            ' before deletion.
            NuevoCambio("frmGrid1")

            'para el nodo padre, se accede de la siguiente manera:
            If ruta_grid1 = "/" Then
                idLinea = 0 'cuando se accede desde renglones de los primeros niveles
            Else
                ' idLinea is the parent concept whose decomposition holds these rows. It is only
                ' used for placeholder rows that have no partida.
                idLinea = GetLastNode(ruta_grid1)
            End If

            ' The loop runs backwards so that removing row i does not shift the indexes of
            ' selected rows not yet visited. Rows 0 and 1 are never touched.
            For i = FlexGrid.Rows.Count - 2 To 2 Step -1 'Primera linea = cabecera. Segunda linea (i = 1): Nivel Base
                If FlexGrid.Rows(i).Selected Then
                    ' Because the loop goes downward, this ends holding the lowest deleted row
                    ' index, which is later used to place the cursor.
                    fila_eliminada = i
                    hijo = FlexGrid.GetData(i, "idx")
                    ' An idx of 0 or less marks a row with no partida. Only the parent's position
                    ' counters are adjusted, using the 1-based position i - 1.
                    If hijo > 0 Then
                        pmt.Partida(hijo).Eliminar()
                    Else
                        'elemento vacío que se muestra al acceder a un nodo hermano de otro dividido. No tiene partida asociada, sólo hay que eliminar la línea de la hoja de cálculo.
                        pmt.Concepto(idLinea).Descomposicion.DecrementarPosiciones(i - 1)
                    End If
                    FlexGrid.Rows.Remove(i)
                    ' DoEvents lets the UI repaint between removals during long deletions.
                    My.Application.DoEvents()
                End If
            Next

            'Actualizar las posiciones
            For i = 2 To FlexGrid.Rows.Count - 2
                ' Positions are 1-based from the first data row, so row 2 gets position 1 and row
                ' 5 gets position 4, closing gaps left by removed rows.
                FlexGrid.SetData(i, "posicion", i - 1)
            Next

            If ruta_grid1 <> "/" Then
                ' Inside a concept, the parent is flagged esNuevo and the budget is recalculated.
                ' At the top level ("/") neither step happens.
                pmt.Concepto(CLng(GetLastNode(ruta_grid1))).SetDataBoolean("esNuevo", True)
                pmt.ActualizarPresupuesto()
            End If

            ' The column is saved before the dataset update and clear, and it is passed to
            ' ActualizarVista with the deleted row so the cursor returns to the same place.
            Dim col As Integer = FlexGrid.Col
            pmt.UpdateDataSet("PMT")
            pmt.ClearDataSet("PMT")

            ActualizarVista(fila_eliminada, col)

            ' The child windows are refreshed after this grid so that they read the new current
            ' row.
            If isOpen("frmGrid2") Then
                ActualizarDescomposicion()
            End If
            If isOpen("frmGridM") Then
                ActualizarLineasMedicion()
            End If
            If isOpen("frmGridC") Then
                ActualizarLineasCertificacion()
            End If

            Me.Enabled = True
            Me.Focus()
            FlexGrid.Focus()
            frmMain.Cursor = Cursors.Default
            frmMain.DesactivarBarraProgreso()
        End If
    End Sub

    ''' <summary>
    ''' Works on the selected rows of the main grid. When the cursor is in cant_real, it resets the
    ''' real quantity to cant_tipo, discarding measurement lines. In any other column, it certifies
    ''' the whole real quantity.
    ''' </summary>
    Private Sub mnuOpcionesRejillaTransformar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpcionesRejillaTransformar.Click
        Try
            Dim cant_cert, cant_real, cant_tipo, longitud As Decimal
            Dim i, pos, confirmar As Integer
            Dim idPartida, idOrigen, idDestino, idLineaC As Long
            Dim lc As clsLineaC
            Dim lcs As clsLineasCertificacion
            Dim lms As clsLineasMedicion
            Dim partida As clsPartida

            ' The change is recorded before anything is modified, and the last row is excluded
            ' from the selection as in EliminarSeleccion.
            NuevoCambio("frmGrid1")

            FlexGrid.Rows.Item(FlexGrid.Rows.Count - 1).Selected = False


            If FlexGrid.Col = FlexGrid.Cols("cant_real").Index Then

                ' Rows are walked bottom-up from the last data row, skipping the header and base
                ' rows and any row without a partida (idx of 0 or less).
                For i = FlexGrid.Rows.Count - 2 To 2 Step -1
                    If FlexGrid.Rows(i).Selected Then
                        idPartida = FlexGrid.GetData(i, "idx")
                        If idPartida > 0 Then
                            partida = pmt.Partida(idPartida)
                            lms = partida.LineasMedicion

                            If lms.numeroLineas() > 0 Then

                                ' The hijo value is only used to build the code route shown in the
                                ' confirmation message.
                                idOrigen = partida.GetDataLong("hijo")

                                confirmar = MessageBox.Show("Va a eliminar las líneas de medición de la partida" & vbCrLf & pmt.CodesRoute(ruta_grid1 & idOrigen & "/") & "   ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                                ' Confirmation is asked once per partida that has measurement
                                ' lines. Answering No leaves both the lines and cant_real
                                ' unchanged for that partida only.
                                If confirmar = Windows.Forms.DialogResult.Yes Then
                                    lms.Eliminar()
                                    cant_tipo = partida.GetDataDecimal("cant_tipo")
                                    partida.SetDataCantidad("cant_real", cant_tipo)
                                End If
                            Else
                                ' With no measurement lines there is nothing to lose, so cant_real
                                ' is set to cant_tipo without asking.
                                cant_tipo = partida.GetDataDecimal("cant_tipo")
                                partida.SetDataCantidad("cant_real", cant_tipo)
                            End If

                        End If
                    End If
                Next

                If isOpen("frmGridM") Then
                    ActualizarLineasMedicion()
                End If
            Else

                For i = FlexGrid.Rows.Count - 2 To 2 Step -1
                    If FlexGrid.Rows(i).Selected Then
                        idPartida = FlexGrid.GetData(i, "idx")
                        If idPartida > 0 Then
                            partida = pmt.Partida(idPartida)
                            lcs = partida.LineasCertificacion
                            cant_cert = partida.GetDataDecimal("cant_cert")
                            cant_real = partida.GetDataDecimal("cant_real")
                            ' longitud is the part of the real quantity not yet certified. For
                            ' example, cant_real 120 and cant_cert 100 give 20.
                            longitud = cant_real - cant_cert

                            ' cant_cert always becomes cant_real, whether or not certification
                            ' lines exist.
                            partida.SetDataCantidad("cant_cert", cant_real)

                            ' When certification lines already exist, the difference is appended
                            ' as a new line after the last position, so the lines still add up to
                            ' the new cant_cert. In the example, a line of 20 is added.
                            If lcs.numeroLineas > 0 Then
                                idDestino = partida.GetDataLong("hijo")
                                pos = lcs.ultimaPosicion + 1
                                idLineaC = pmt.CrearNuevaLineaC(idPartida, pos)
                                lc = pmt.LineaC(idLineaC)
                                lc.SetDataDecimal("longitud", longitud)
                                lc.SetDataDecimal("parcial", longitud)
                                lc.SetDataInteger("tipo", 1)
                                ' The new line is stamped with num_cert, the value held in that
                                ' variable, in its modificado field.
                                lc.SetDataInteger("modificado", num_cert)
                            Else
                                ' Without certification lines, lines are copied only when the
                                ' confCopiarLM user setting is "SI". Its default here is "NO".
                                If GetSetting("NORNEDOR", "CfgUser", "confCopiarLM", "NO") = "SI" Then
                                    partida.TransformarCantidades("RC", "Copiar", "Reemplazar", False)
                                End If
                            End If

                        End If
                    End If
                Next

                If isOpen("frmGridC") Then
                    ActualizarLineasCertificacion()
                End If

            End If

            ' The grid is redrawn in place, keeping the current row and column.
            ActualizarVista(FlexGrid.Row, FlexGrid.Col)

        Catch ex As Exception
            ' Failures are logged with the handler name, and the user sees only a generic message;
            ' changes already made to earlier rows stay applied.
            AddLog("frmGrid1.mnuOpcionesRejillaTransformar_Click: " & ex.Message)
            MessageBox.Show("No se pudo completar la operación. Consulte al servicio técnico.")
        End Try
    End Sub


End Class
