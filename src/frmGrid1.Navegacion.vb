Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

    Public Sub ActualizarCaptionColumns()
        Dim fila As Integer
        Dim vista As String
        Dim tmp As String
        Dim cr As CellRange

        ' decDC sets the decimal places of the totals in the headings. With decDC = 2, 1234.5
        ' shows as "1,234.50".
        tmp = "###,###,###,###,##0." & StrDup(decDC, "0")

        Dim concepto_seleccionado As Long
        ' The root route "/" maps to concept 0. Otherwise the last route node is the concept id.
        If ruta_grid1 = "/" Then
            concepto_seleccionado = 0
        Else
            concepto_seleccionado = CLng(GetLastNode(ruta_grid1))
        End If
        ' Totals for the concept shown are recalculated before any heading is written.
        pmt.Concepto(concepto_seleccionado).Descomposicion.CalcularTotales()

        'Columna Presupuesto tipo
        fila = FlexGrid.Cols("imp_tipo").Index
        ' Each heading spans the two fixed rows, so the vbCrLf puts the total on the second line.
        cr = FlexGrid.GetCellRange(0, fila, 1, fila)
        ' From the second certification on, the type columns are headed as the previous
        ' certification.
        If num_cert > 1 Then
            If vista_capitulos = True Then
                cr.Data = "Certificado anterior" & vbCrLf & Format(total_tipo, tmp)
            Else
                cr.Data = "Certif. anterior" & vbCrLf & Format(total_tipo, tmp)
            End If
        Else
            cr.Data = "Presupuesto Tipo" & vbCrLf & Format(total_tipo, tmp)
        End If

        'Columna Mediciones tipo
        fila = FlexGrid.Cols("cant_tipo").Index
        cr = FlexGrid.GetCellRange(0, fila, 1, fila)
        If num_cert > 1 Then
            cr.Data = "Cant.cert." & vbCrLf & "anterior"
        Else
            cr.Data = "Medición" & vbCrLf & "Tipo"
        End If

        ' With indirect costs, the type quantity and amount columns are hidden and the price with
        ' indirect costs is shown only in item view, with decDUO decimals.
        If costes_indirectos <> 0 Then
            fila = FlexGrid.Cols("cant_tipo").Index
            FlexGrid.Cols(fila).Visible = False

            fila = FlexGrid.Cols("precio2").Index
            FlexGrid.Cols(fila).Width = 70
            FlexGrid.Cols(fila).Visible = vista_partidas
            FlexGrid.Cols(fila).AllowMerging = True
            FlexGrid.Cols(fila).Format = "N" & decDUO
            cr = FlexGrid.GetCellRange(0, fila, 1, fila)
            cr.Data = "Precio" & vbCrLf & "c/CI"

            fila = FlexGrid.Cols("imp_tipo").Index
            FlexGrid.Cols(fila).Visible = False
        End If

        'Columna Presupuesto inicial
        fila = FlexGrid.Cols("imp_real").Index
        cr = FlexGrid.GetCellRange(0, fila, 1, fila)
        FlexGrid.Cols("imp_real").Caption = "Presupuesto Real"
        cr.Data = "Presupuesto Real" & vbCrLf & Format(total_real, tmp)

        'Columna certificado a origen
        If Not version_desarrolladores Then
            fila = FlexGrid.Cols("imp_cert").Index
            cr = FlexGrid.GetCellRange(0, fila, 1, fila)
            If vista_capitulos = True Then
                cr.Data = "Certificado a origen" & vbCrLf & Format(total_cert, tmp)
            Else
                cr.Data = "Certificado" & vbCrLf & Format(total_cert, tmp)
            End If
        End If

        'Columna Porcentaje/Desviación
        If Not version_desarrolladores Then
            ' The root and the inner levels read different settings with different defaults.
            If ruta_grid1 = "/" Then
                vista = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
            Else
                vista = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
            End If

            If vista = "Tipo" Then
                fila = FlexGrid.Cols("desv_tipo").Index
                cr = FlexGrid.GetCellRange(0, fila, 1, fila)
                ' The zero check avoids dividing by zero.
                If total_tipo = 0 Or total_real = 0 Then
                    cr.Data = "õ"
                ElseIf total_tipo < total_real Then
                    ' With total_tipo 80 and total_real 100, this gives (1 - 0.8) * 100 = 20,
                    ' shown as "+20%".
                    cr.Data = "+" & RoundDec((1 - (total_tipo / total_real)) * 100, 0) & "%"
                Else
                    cr.Data = "-" & RoundDec(((total_tipo / total_real) - 1) * 100, 0) & "%"
                End If

            ElseIf vista = "Presupuesto" Then
                fila = FlexGrid.Cols("desv_tipo").Index
                cr = FlexGrid.GetCellRange(0, fila, 1, fila)
                cr.Data = "%"

            Else
                fila = FlexGrid.Cols("porcentaje").Index
                FlexGrid.SetCellStyle(0, fila, FlexGrid.Styles("Normal"))
                cr = FlexGrid.GetCellRange(0, fila, 1, fila)
                ' The zero check avoids dividing by zero.
                If total_real = 0 Then
                    cr.Data = "   %"
                ElseIf total_cert = 0 Then
                    cr.Data = "0 %"
                Else
                    ' With total_cert 250 and total_real 1000, this shows " 25%".
                    cr.Data = " " & RoundDec((total_cert / total_real) * 100, 0) & "%"
                End If
            End If
        End If
    End Sub

#Region "Botones navegación"
    Private Sub btSubir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSubir.Click
        SubirNivel()
    End Sub

    Public Sub BajarNivel()
        Try
            ' Commit any pending cell edit and let its events run before the selected row is read.
            FlexGrid.FinishEditing()
            My.Application.DoEvents()

            'Inicializar valores
            If FlexGrid.Row = FlexGrid.Rows.Count - 1 Then Exit Sub

            ' Verificar que la linea actual sea distinta de 0. Ese es un
            ' caso especial que hay que tratar de manera especial
            Dim id_linea As Long
            Dim id_hijo As Long
            id_linea = FlexGrid.GetData(FlexGrid.Row, "idx")
            ' Rows whose idx is 0 are never opened.
            If id_linea = 0 Then Exit Sub

            id_hijo = CLng(FlexGrid.GetData(FlexGrid.Row, "hijo"))

            Dim cpt As clsConcepto
            cpt = pmt.Concepto(id_hijo)

            'Obtener el código y comprobar que exista
            Dim codigo As String
            codigo = cpt.GetDataCodigo
            ' Concepts with no code or whose code contains "@" are not opened.
            If codigo = "" Or codigo.Contains("@") Then
                Exit Sub
            End If

            frmMain.Cursor = Cursors.WaitCursor

            ' Si existe flecha abajo dentro de la fila, el concepto tiene descomposición.
            ' en caso contrario no
            Dim es_capitulo As Boolean
            es_capitulo = cpt.esCapitulo

            ' Si dentro del concepto hay algún otro presupuesto maestro
            If (ruta_grid1 = "/" Or es_capitulo) Then
                ' At the root any concept is opened inside this grid. Deeper down only chapters
                ' are. Routes grow one node at a time, as "/12/" becomes "/12/45/".
                ruta_grid1 = ruta_grid1 & id_hijo & "/"
                Dim pos_hijo As Integer
                pos_hijo = pmt.Partida(id_linea_actual).GetDataPosicion
                ruta_pos1 = ruta_pos1 & pos_hijo & "/"
                Dim col_codigo As Integer
                col_codigo = FlexGrid.Cols("codigo").Index
                ActualizarVista(2, col_codigo)

                'Actualizar la vista de descomposiciones si procede
                If isOpen("frmGrid2") Then ActualizarDescomposicion()
                If isOpen("frmGridM") Then ActualizarLineasMedicion()
                If isOpen("frmGridC") Then ActualizarLineasCertificacion()

                'Los dos primeros años del NORNEDOR @Grilla5
                If version_super_usuario Then
                    Dim i As Integer
                    For i = 0 To FlexGrid.Rows.Count - 2
                        FlexGrid.Styles.Normal.WordWrap = True
                        FlexGrid.AutoSizeRow(i)
                    Next i
                End If

                FlexGrid.Refresh() 'Para que se aprecie la elipsis que pueda salir en el siguiente grid
                frmMain.Cursor = Cursors.Default

            ElseIf cpt.esParametrico() Then
                frmPriceP.Show()
                frmPriceP.CargarPrecio(id_hijo, pmt)
                FlexGrid.Refresh()
                frmMain.Cursor = Cursors.Default

            Else
                Dim nom_col As String
                Dim col As Integer

                ' Mostrar el formulario frmGrid2 y ocultar el formulario frmGrid1
                ' si está maximizado.
                ' Acutalizarlo con la vista apropiada

                If WindowState = FormWindowState.Maximized Then
                    ' A maximized window is restored so the detail windows can be placed below it.
                    Me.WindowState = FormWindowState.Normal
                End If

                'Recordar la columna en la que está el usuario para colocarse en la misma tras realizar la visualización
                col = FlexGrid.Col
                nom_col = FlexGrid.Cols(col).Name

                ' el metodo GetPathFromHand produce una ruta ABSOLUTA respecto
                ' a la ruta actual. Lo ideal es pasarle siempre la ruta ABSOLUTA
                ' y no manejarlo con las rutas relativas (sin '/' al principio y/o
                ' al final
                ruta_grid2 = "/" & id_hijo & "/"
                ruta_pos2 = "/" & FlexGrid.GetDataDisplay(FlexGrid.Row, "posicion") & "/"

                'Seleccionar la celda de origen/fila actual antes de inicilizar las filas para evitar que se añada a la selección mutliple la linea actual el ColColapsed
                DeseleccionarFilas()
                FlexGrid.Select(row_actual, col_actual, True)
                FlexGrid.Rows(FlexGrid.Row).Selected = True

                ' The cursor is reset before the branches below, because several of them leave
                ' with Exit Sub.
                frmMain.Cursor = Cursors.Default

                'Lanzar los formularios de descompsición y/o mediciones/certificación
                'en función de los valores de la vista actual de cada uno

                If pmt.esBasePrecios Or version_desarrolladores Then
                    If isOpen("frmGrid2") Then
                        frmGrid2.ActualizarVista(2, 0)
                    ElseIf frmMain.mnuViewRejilla2.Checked Then
                        frmGrid2.Show()
                    End If

                ElseIf nom_col = "cant_cert" Or nom_col = "imp_cert" Then
                    If isOpen("frmGridC") Then
                        Exit Sub
                    Else
                        frmGridC.Show()
                    End If

                ElseIf nom_col = "cant_real" Or nom_col = "imp_real" Then
                    If isOpen("frmGridM") Then
                        Exit Sub
                    Else
                        frmGridM.Show()
                    End If

                ElseIf nom_col = "precio" Then
                    ' With both detail windows open, those whose menu entry is unchecked are
                    ' closed in favour of frmGrid2.
                    If isOpen("frmGridC") And isOpen("frmGridM") Then
                        If frmMain.mnuViewRejilla2.Checked Then
                            If Not (frmMain.mnuViewRejillaC.Checked) Then
                                frmGridC.Close()
                            End If
                            If Not (frmMain.mnuViewRejillaM.Checked) Then
                                frmGridM.Close()
                            End If
                        End If
                    End If
                    If isOpen("frmGrid2") Then
                        Exit Sub
                    Else
                        frmGrid2.Show()
                    End If

                Else
                    'Caso del resto de pestañas
                    If Not (isOpen("frmGrid2")) And frmMain.mnuViewRejilla2.Checked Then
                        frmGrid2.Show()
                    End If
                    If Not (isOpen("frmGridM")) And frmMain.mnuViewRejillaM.Checked Then
                        frmGridM.Show()
                    End If
                    If Not (isOpen("frmGridC")) And frmMain.mnuViewRejillaC.Checked Then
                        frmGridC.Show()
                    End If
                End If

                'Colocar las ventanas justo debajo del grid1 para que no se solapen
                ColocarGrids()

                'Actualiza el grid de Links
                frmAA.ActualizarAdjuntos("")

                'Mantener la columna de origen para posicionarnos sobre ella si ya está abierto
                If isOpen("frmGridC") Then
                    frmGridC.FlexGrid.Focus()
                ElseIf isOpen("frmGridM") Then
                    frmGridM.FlexGrid.Focus()
                ElseIf isOpen("frmGrid2") Then
                    frmGrid2.FlexGrid.Focus()
                End If

                ConfigurarAnchoColumnas()

            End If
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid1.BajarNivel(" & ruta_grid1 & "): " & ex.Message)
            Try
                GoTo_Inicio()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub SubirNivel()
        Try
            FlexGrid.FinishEditing()

            If ruta_grid1 = "/" Then Exit Sub

            frmMain.Cursor = Cursors.WaitCursor

            'ACTUALIZAR DataSet
            UpdateDataSetPMT()
            ClearDataSetPMT()

            'Como viene colapsado el vector, sabemos que
            'en ruta_pos solo hay 3 elementos
            Dim posicion As Integer
            ' Read before the routes are trimmed. The row reselected after going up is posicion +
            ' 1, so "/3/" gives ActualizarVista(4, ...).
            posicion = CInt(GetLastNode(ruta_pos1))

            'Acutalizar los datos de presupuestos tipo y real, y certificaciones
            If isOpen("frmGrid2") Then frmGrid2.Close()
            If isOpen("frmGridM") Then frmGridM.Close()
            If isOpen("frmGridC") Then frmGridC.Close()

            'Si está abierto el frmObservaciones hay que cerrarlo porque estará cambiado el concepto descompuesto
            If isOpen("frmLongText") Then frmLongText.Close()
            If isOpen("frmNotes") Then frmNotes.Close()

            'Columna en la que está el usuario para colocarse en la misma tras realizar la visualización
            Dim col_codigo As Integer
            col_codigo = FlexGrid.Cols("codigo").Index

            ' A route of depth 2 goes straight back to the root, and both routes are reset
            ' together.
            If GetProfRoute(ruta_grid1) = 2 Then
                ruta_grid1 = "/"
                ruta_pos1 = "/"

            Else
                ruta_grid1 = GetLeftRoute(ruta_grid1)
                ruta_pos1 = GetLeftRoute(ruta_pos1)
            End If

            If ruta_grid1 = "" And ruta_pos1 = "" Then
                frmMain.Cursor = Cursors.Default
                MessageBox.Show("Error al subir")
                Exit Sub
            End If

            Dim pos As Integer
            pos = posicion + 1

            ActualizarVista(pos, col_codigo)

            frmMain.Cursor = Cursors.Default

        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid1.SubirNivel(" & ruta_grid1 & "): " & ex.Message)
            Try
                GoTo_Inicio()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub VerSiguienteCapitulo()
        Try
            'Detenemos edición activa
            FlexGrid.FinishEditing()
            ' At the root there are no sibling chapters, so this moves to the next item instead.
            If ruta_grid1 = "/" Then
                FlexGrid.Rows(FlexGrid.Row).Selected = True
                VerSiguientePartida()
                Exit Sub
            End If

            ' Actualización del DataSet modificado a el MilProfesional
            UpdateDataSetPMT()
            ClearDataSetPMT()

            Dim posicion As Integer
            Dim id_concepto As Long
            Dim id_partida As Long
            Dim pos As Integer
            Dim pos_capitulo As Integer
            Dim siguiente As Integer

            id_concepto = 0
            posicion = CInt(GetLastNode(ruta_pos1))
            ' The parent concept is the second-to-last node of the route. At depth 2 the parent is
            ' the root, concept 0.
            If GetProfRoute(ruta_grid1) <> 2 Then id_concepto = CLng(GetLastNode(GetLeftRoute(ruta_grid1)))
            Dim desc As clsDescomposicion
            desc = pmt.Concepto(id_concepto).Descomposicion
            ' A breakdown with a single child has no other chapter to move to.
            If desc.numeroHijos = 1 Then
                Exit Sub
            Else
                ' Si la posición de la última Partida que abrimos en Descomposición
                ' es la última posición. Tenemos que saltar al primer capítulo.
                pos_capitulo = desc.data_view(desc.data_view.Count - 1).Item("posicion")
                ' When the chapter shown is the last entry of the parent breakdown, wrap around to
                ' its first entry.
                If posicion = pos_capitulo Then
                    id_partida = desc.data_view(0).Item("idx")
                Else
                    ' Hay que buscar el siguiente Capítulo a mostrar
                    pos = 0
                    Dim salir_for As Boolean

                    salir_for = False
                    ' Linear scan for the current position. pos ends one past the match, so
                    ' data_view(pos) is the next entry. For positions 1, 2, 3 with current 2, the
                    ' match is at index 1 and pos becomes 2, the third entry. With no match, pos
                    ' stops at numeroHijos - 1, the last entry.
                    While salir_for = False And pos < (desc.numeroHijos - 1)
                        siguiente = desc.data_view(pos).Item("posicion")
                        If siguiente = posicion Then salir_for = True
                        pos = pos + 1
                    End While
                    id_partida = desc.data_view(pos).Item("idx")
                End If
                Dim p As clsPartida
                p = pmt.Partida(id_partida)
                'Mirar que sea un capítulo
                id_concepto = p.GetDataLong("hijo")
                pos_capitulo = p.GetDataPosicion
                ' Only chapters are opened. Returning here leaves the routes unchanged.
                If Not pmt.Concepto(id_concepto).esCapitulo Then Exit Sub

                ' El Hijo y Posición del concepto a visualizar ya los tenemos
                ' por tanto, añadimos estos valores a la ruta
                ruta_grid1 = GetLeftRoute(ruta_grid1) & id_concepto & "/"
                ruta_pos1 = GetLeftRoute(ruta_pos1) & pos_capitulo & "/"

                If pmt.Concepto(id_concepto).GetDataCodigo.Contains("@") Then
                    VerSiguienteCapitulo()
                    Exit Sub
                End If

                'Columna en la que está el usuario para colocarse en la misma tras realizar la visualización
                Dim col_codigo As Integer
                col_codigo = FlexGrid.Cols("codigo").Index

                ' Se actualiza el grid 1
                ActualizarVista(2, col_codigo)

                ' Se actualiza el grid de descomposiciones -si procede-
                If isOpen("frmGrid2") Then ActualizarDescomposicion()
                If isOpen("frmGridM") Then
                    ActualizarLineasMedicion()
                    ' The chapter-change flag and timer are set only when a measurement or
                    ' certification window is open.
                    cambio_capitulo = True
                    tmrChangeCap.Enabled = True
                End If
                If isOpen("frmGridC") Then
                    ActualizarLineasCertificacion()
                    cambio_capitulo = True
                    tmrChangeCap.Enabled = True
                End If

                ConfigurarAnchoColumnas()
                'Regresamos el foco a la userform del grid principal para el funcionamiento de KEY_DOWN
                FlexGrid.Focus()
            End If
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmGrid1.VerSiguienteCapitulo(" & ruta_grid1 & "): " & ex.Message)
            Try
                GoTo_Inicio()
            Catch
            End Try
            MessageBox.Show("Error realizando la visualización. Consulte al servicio técnico.")
        End Try
    End Sub

    Public Sub VerSiguientePartida()
        ' Fewer than five rows leaves no item to move to.
        If FlexGrid.Rows.Count < 5 Then Exit Sub

        Dim id_concepto As Long
        Dim row As Integer
        Dim sel As CellRange

        sel = FlexGrid.Selection
        ' Starts from the selection's top row rather than .Row, so the button or menu works even
        ' without focus on the grid.
        row = sel.TopRow
        DeseleccionarFilas()

        'En este método no se usa '.Row' porque sino el usuario tiene que estar con el foco enm la grid si no cuando pulse en el botón o menú siguiente no hará nada.
        'Bucle hasta llegar la primera Partida despues de las cabeceras de los capitulos
        id_concepto = 0
        row += 1
        ' Rows with idx 0 are skipped. The last grid row is never examined.
        Do While ((row < FlexGrid.Rows.Count - 1) And (id_concepto = 0))
            id_concepto = CLng(FlexGrid.GetData(row, "idx"))
            row += 1
        Loop

        'Seleccionar la Partida destino
        If id_concepto = 0 Then
            row = 2
        Else
            row -= 1
        End If


        FlexGrid.Row = row
        FlexGrid.Rows(row).Selected = True

        ' Focus moves to the first open detail window, checked in the order C, M, 2.
        If isOpen("frmGridC") Then
            frmGridC.Focus()
            frmGridC.FlexGrid.Focus()
        ElseIf isOpen("frmGridM") Then
            frmGridM.Focus()
            frmGridM.FlexGrid.Focus()
        ElseIf isOpen("frmGrid2") Then
            frmGrid2.Focus()
            frmGrid2.FlexGrid.Focus()
        End If
    End Sub

#End Region
End Class
