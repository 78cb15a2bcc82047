''' <summary>
''' Lists and edits the incidence rows stored in IncidenciasPC for one concept, id_pc, in a grid
''' sorted by position. An edit panel below the grid is shown by growing the form from 268 to 385
''' pixels high. The caller sets id_pc and calls LeerIncidencias, which loads the rows into pmt's
''' dataset and shows the form. The add, modify and delete buttons change that same dataset table,
''' save it with UpdateDataSet, clear it and reload the grid through LeerIncidencias. The group box
''' title holds the edit mode that btAplicar_Click switches on, while the chapter and partida combos
''' resolve a Descomposiciones row into id_partida_actual, which the apply step writes into the
''' saved row.
''' </summary>
Public Class frmIncidencias

    ''' <summary>
    ''' Idx of the Descomposiciones row chosen through the chapter and partida combos. Each combo
    ''' change and btAñadir_Click reset it to 0, so a row saved without choosing a partida stores 0.
    ''' </summary>
    Dim id_partida_actual As Long
    ''' <summary>
    ''' Concept whose incidences are shown. It must be set before LeerIncidencias, because it
    ''' filters both the SQL and the DataView, it is stored in new rows and it bounds the position
    ''' shift on delete.
    ''' </summary>
    Public id_pc As Long
    ''' <summary>
    ''' True only while ActualizarDatos runs, so cbCapitulo_TextChanged does not drop the partida
    ''' list open when the panel is filled from a grid row.
    ''' </summary>
    Dim leyendo_incidencias As Boolean = False

    ''' <summary>
    ''' Pairs with Load, which disables frmReportAP while this form is open.
    ''' </summary>
    Private Sub frmIncidencias_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frmReportAP.Enabled = True
    End Sub

    Private Sub frmIncidencias_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain
        ' A height of 268 keeps the edit panel hidden below the grid; the add and modify buttons
        ' raise it to 385 and apply or cancel bring it back.
        Me.Height = 268
        frmReportAP.Enabled = False

        ' Builds standard numeric format strings from the decimal settings; for example, decDS = 2
        ' gives "N2" for the quantity column.
        Me.FlexGrid.Cols("cantidad").Format = "N" & decDS
        Me.FlexGrid.Cols("precio").Format = "N" & decDUO
        Me.FlexGrid.Cols("importe").Format = "N" & decDC

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database, recomputing each amount and the total instead of
    ''' reading the stored importe. The delete and apply buttons both call it after saving, and they
    ''' then search its dataset table by idx. Errors are only logged.
    ''' </summary>
    Public Sub LeerIncidencias()
        Try
            Dim sFil As String

            Dim codigo As String
            Dim id_padre As Long
            Dim id_partida As Long
            Dim posicion As Integer
            Dim unidades As String
            Dim nombre As String

            Dim cantidad As Decimal
            Dim precio As Decimal
            Dim importe As Decimal
            Dim total As Decimal

            ' ---- Primero leemos los capítulos
            LeerCapitulos()

            ' ---- Visualizamos el precio contradictorio
            ' ------------------------------------------
            Me.lblTitulo.Text = "Precio contradictorio:    " & pmt.Concepto(id_pc).GetDataCodigo
            sFil = "SELECT * FROM IncidenciasPC WHERE [id_concepto]=" & id_pc

            pmt.ClearDataSet("IncidenciasPC")
            pmt.FillDataSet("IncidenciasPC", sFil)
            Dim dv As DataView = New DataView(pmt.dataset.Tables("IncidenciasPC"))
            ' The filter repeats the SQL condition. Sorting by posicion makes grid row i hold
            ' posicion i when positions run 1..n, and the insert and delete position logic relies
            ' on this.
            dv.RowFilter = "[id_concepto]=" & id_pc

            dv.Sort = "[posicion]"

            ' Dropping to 1 first discards every old data row and keeps only the header, then the
            ' grid is sized for the new count.
            Me.FlexGrid.Rows.Count = 1
            Me.FlexGrid.Rows.Count = dv.Count + 1

            Dim idx_hijo As Long

            importe = 0
            For j As Integer = 0 To dv.Count - 1
                Dim i As Integer = j + 1
                ' The hidden idx and id_partida columns let the buttons map a grid row back to its
                ' dataset row and partida.
                idx_hijo = CLng(dv(j).Item("idx"))
                id_partida = CLng(dv(j).Item("id_partida"))
                Me.FlexGrid.SetData(i, "idx", idx_hijo)
                Me.FlexGrid.SetData(i, "id_partida", id_partida)
                posicion = CInt(dv(j).Item("posicion"))
                Me.FlexGrid.SetData(i, "posicion", posicion)

                ' ---- Comprobamos si la partida coge al capítulo
                If pmt.ExistePartida(id_partida) Then
                    ' Only rows whose partida still exists get a code and unit, and these come
                    ' from the partida's child concept ("hijo").
                    With pmt.Partida(id_partida)
                        id_padre = .GetDataLong("hijo")
                        With pmt.Concepto(id_padre)
                            codigo = .GetDataCodigo
                            unidades = .GetDataUnidades
                        End With
                    End With
                    Me.FlexGrid.SetData(i, "codigo", codigo)
                    Me.FlexGrid.SetData(i, "ud", unidades)
                End If


                nombre = dv(j).Item("texto").ToString
                Me.FlexGrid.SetData(i, "textocorto", nombre)

                cantidad = TDec(dv(j).Item("cantidad").ToString)
                ' Zero quantities and prices are left blank in the grid instead of showing 0.
                If cantidad <> 0 Then Me.FlexGrid.SetData(i, "cantidad", cantidad)

                precio = TDec(dv(j).Item("precio").ToString)
                If precio <> 0 Then Me.FlexGrid.SetData(i, "precio", precio)

                ' Example: cantidad 2 and precio 3.5 give 7, which is then passed to RoundDec with
                ' decDC. A row with cantidad 0 adds nothing to total.
                importe = RoundDec(cantidad * precio, decDC)
                If importe <> 0 Then Me.FlexGrid.SetData(i, "importe", importe)

                total = total + importe
            Next

            ' ---- Visualizamos total del PC
            Me.tbTotal.Text = total.ToString


            Me.Show()

            ' ---- Desmarcamos todas las filas
            For i As Integer = 1 To Me.FlexGrid.Rows.Count - 1
                ' Row 0 is the header, so only data rows are unselected.
                Me.FlexGrid.Rows(i).Selected = False
            Next

            ' ---- Y por último activamos el panel de modificación
            If dv.Count > 0 Then
                ' An empty list disables the grid, which leaves the add button, tinted khaki
                ' instead of light blue, as the next step.
                Me.FlexGrid.Enabled = True
                btAñadir.BackColor = Drawing.Color.LightBlue
            Else
                Me.FlexGrid.Enabled = False
                btAñadir.BackColor = Drawing.Color.Khaki
            End If


        Catch ex As Exception
            AddLog("frmIncidencias.LeerIncidencias: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the panel in new mode. The group box text set here is what btAplicar_Click matches to
    ''' insert a row.
    ''' </summary>
    Private Sub btAñadir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAñadir.Click
        ' -----------------------------------------------------------
        ' Pulsado el botón de nueva incidencia
        ' -----------------------------------------------------------
        Me.Height = 385
        Me.gbIncidencia.Text = "Nueva incidencia"
        ' Partidas are cleared because they depend on a chapter not yet chosen. Description and
        ' price become editable for a free-text row.
        Me.cbPartida.Items.Clear()

        Me.tbCantidad.Text = ""

        Me.tbDescripcion.Text = ""
        Me.tbDescripcion.ReadOnly = False

        Me.tbPrecio.Text = ""
        Me.tbPrecio.ReadOnly = False

        Me.tbImporte.Text = ""

        Try

            ' ---- Primero leemos los capítulos
            LeerCapitulos()

            ' Drops the chapter list open so the user starts by picking a chapter.
            Me.cbCapitulo.DroppedDown = True

        Catch ex As Exception
            AddLog("frmIncidencias.btEliminar_Click: " & ex.Message)
        End Try

        ' Reset after the chapter reload, so the new row has no partida until one is picked.
        id_partida_actual = 0

    End Sub

    Private Sub btModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btModificar.Click
        ' -------------------------------------------
        ' Modificar incidencia
        ' -------------------------------------------

        ' Nada seleccionado
        If Me.FlexGrid.Row < 1 Then Exit Sub

        Me.Height = 385
        ' This title puts btAplicar_Click in modify mode, so it edits the row under FlexGrid.Row.
        Me.gbIncidencia.Text = "Modificar incidencia"

        Try
            ActualizarDatos()

        Catch ex As Exception
            AddLog("frmIncidencias.btModificar_Click: " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Copies the current grid row into the panel. Setting the combo texts fires their handlers,
    ''' which reload partidas, set id_partida_actual and fill the text boxes from the partida. The
    ''' grid values are written last, so they override what the handlers put there.
    ''' </summary>
    Private Sub ActualizarDatos()

        ' Set before the combo texts change and cleared in Finally, even if a lookup throws.
        leyendo_incidencias = True
        Try

        Dim id_partida As Long
        Dim id_padre As Long
        Dim id_hijo As Long
        Dim codigo_padre As String
        Dim codigo_hijo As String
        Dim posicion As Integer

        id_partida = CLng(Me.FlexGrid.GetData(Me.FlexGrid.Row, "id_partida"))
        ' Rows without a partida clear both combos, whose handlers then exit early, and unlock
        ' description and price for free text.
        If id_partida = 0 Then
            Me.cbCapitulo.Text = ""
            Me.cbPartida.Text = ""

            Me.tbDescripcion.ReadOnly = False

            Me.tbPrecio.ReadOnly = False

        Else

            With pmt.Partida(id_partida)
                id_padre = .GetDataLong("padre")
                ' A partida with padre 0 hangs from the root, shown by the same "<RAIZ>" entry
                ' that LeerCapitulos puts first.
                If id_padre = 0 Then
                    codigo_padre = "<RAIZ>"
                Else
                    With pmt.Concepto(id_padre)
                        codigo_padre = .GetDataCodigo
                    End With
                End If

                id_hijo = .GetDataLong("hijo")
                With pmt.Concepto(id_hijo)
                    codigo_hijo = .GetDataCodigo
                End With

                posicion = .GetDataPosicion()

            End With

            ' Partidas are loaded before the partida text is set. That text uses the same
            ' "(posicion) codigo" form that cbPartida_TextChanged parses back.
            Me.cbCapitulo.Text = codigo_padre
            Me.LeerPartidas(codigo_padre)
            Me.cbPartida.Text = "(" & posicion & ") " & codigo_hijo

            ' Description and price belong to the partida, so they are locked.
            Me.tbDescripcion.ReadOnly = True

            Me.tbPrecio.ReadOnly = True

        End If

        Me.tbDescripcion.Text = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row, "textocorto")

        Me.tbCantidad.Text = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row, "cantidad")

        Me.tbPrecio.Text = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row, "precio")

        ' Importe is written last, after the quantity and price changes have made their
        ' TextChanged handlers recompute it.
        Me.tbImporte.Text = Me.FlexGrid.GetDataDisplay(Me.FlexGrid.Row, "importe")

        Finally
            leyendo_incidencias = False
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected incidence and saves the table. It then closes the gap in positions with
    ''' a direct UPDATE on the incidences that follow it, and reloads the grid.
    ''' </summary>
    Private Sub btEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminar.Click
        ' ------------------------------------------------------
        ' Eliminar incidencia
        ' ------------------------------------------------------
        Try
            Dim fila As Integer
            Dim idx_hijo As Long
            Dim rowHijo As DataRow

            ' The grid row number is used as the deleted posicion. For example, deleting row 2 of
            ' 4 moves posiciones 3 and 4 to 2 and 3.
            fila = Me.FlexGrid.Row

            ' ---- Localizamos la partida seleccionada
            idx_hijo = CLng(Me.FlexGrid.GetData(Me.FlexGrid.Row, "idx"))
            ' If no dataset row has that idx, indexing (0) throws and the Catch logs it.
            rowHijo = pmt.dataset.Tables("IncidenciasPC").Select("[idx]=" & idx_hijo)(0)

            ' ---- Eliminamos la partida
            rowHijo.Delete()

            ' ---- Actualizamos la tabla
            pmt.UpdateDataSet("IncidenciasPC")
            pmt.ClearDataSet("IncidenciasPC")

            ' ---- También, la posición en las partidas siguientes
            pmt.Ejecutar("UPDATE IncidenciasPC SET [posicion] = [posicion] - 1 WHERE [id_concepto]=" & id_pc & " AND [posicion]>" & fila)

            ' ---- Leemos las partidas para visualizarlas en el grid
            LeerIncidencias()

            ' ---- Seleccionamos la misma fila (en realidad, la anterior)
            If fila = Me.FlexGrid.Rows.Count Then fila -= 1

            ' Example: with three rows, deleting row 3 leaves Rows.Count at 3, so fila steps back
            ' to 2. Deleting the only row leaves just the header, and nothing is selected.
            If Me.FlexGrid.Rows.Count > 1 Then
                Me.FlexGrid.Row = fila
                Me.FlexGrid.Rows(fila).Selected = True
            End If

        Catch ex As Exception
            AddLog("frmIncidencias.btEliminar_Click: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the panel according to the mode in gbIncidencia.Text, then reloads, reselects the
    ''' saved row and collapses the panel. Only tbImporte is validated. It stays empty after
    ''' btAñadir_Click until a quantity, price or partida sets it, so an untouched new row is
    ''' refused with the message.
    ''' </summary>
    Private Sub btAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAplicar.Click
        ' --------------------------------------------------------------
        ' Botón aceptar 
        ' --------------------------------------------------------------
        Try

            If Not IsNumeric(Me.tbImporte.Text) Then
                MessageBox.Show("Compruebe que los datos introducidos son correctos", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            NuevoCambio("")

            Dim fila As Integer
            Dim idx_hijo As Long
            Dim row As DataRow

            Select Case Me.gbIncidencia.Text

                Case "Modificar incidencia"

                    fila = Me.FlexGrid.Row

                    ' ---- Localizamos la partida seleccionada
                    idx_hijo = CLng(Me.FlexGrid.GetData(Me.FlexGrid.Row, "idx"))
                    ' Same idx lookup as in btEliminar_Click, against the table that the last
                    ' LeerIncidencias filled.
                    row = pmt.dataset.Tables("IncidenciasPC").Select("[idx]=" & idx_hijo)(0)

                    ' ---- Actualizamos los datos de la partida
                    ' -----------------------------------------
                    row.BeginEdit()
                    row("id_partida") = Me.id_partida_actual
                    ' Apostrophes are swapped for periods before the text is stored.
                    row("texto") = Me.tbDescripcion.Text.Replace("'", ".")
                    row("cantidad") = TDec(Me.tbCantidad.Text)
                    row("precio") = TDec(Me.tbPrecio.Text)
                    row("importe") = TDec(Me.tbImporte.Text)
                    row.EndEdit()

                    ' ---- Actualizamos la tabla
                    pmt.UpdateDataSet("IncidenciasPC")
                    pmt.ClearDataSet("IncidenciasPC")

                Case "Nueva incidencia"

                    ' The new row goes last. Rows.Count includes the header, so with 3 rows it
                    ' gets posicion 4, the grid row it will occupy after the reload.
                    fila = Me.FlexGrid.Rows.Count

                    Dim idx_nuevo As Long

                    ' Takes the next idx from pmt's counter, which is advanced only after the row
                    ' has been added to the table.
                    idx_nuevo = pmt.idx_incidencias

                    ' ---- Guardamos los datos
                    ' -----------------------
                    row = pmt.dataset.Tables("IncidenciasPC").NewRow()

                    row.BeginEdit()
                    row("idx") = idx_nuevo
                    row("id_concepto") = Me.id_pc
                    row("id_partida") = Me.id_partida_actual
                    row("texto") = Me.tbDescripcion.Text.Replace("'", ".")
                    row("posicion") = fila
                    row("cantidad") = TDec(Me.tbCantidad.Text)
                    row("precio") = TDec(Me.tbPrecio.Text)
                    row("importe") = TDec(Me.tbImporte.Text)

                    row.EndEdit()

                    pmt.dataset.Tables("IncidenciasPC").Rows.Add(row)

                    pmt.idx_incidencias += 1

                    ' ---- Actualizamos la tabla
                    pmt.UpdateDataSet("IncidenciasPC")
                    pmt.ClearDataSet("IncidenciasPC")

            End Select


            ' The reload refills the cleared table, and fila then selects the edited or new row.
            LeerIncidencias()

            Me.FlexGrid.Row = fila
            Me.FlexGrid.Rows(fila).Selected = True

            Me.Height = 268

        Catch ex As Exception
            AddLog("frmIncidencias.btAplicar_Click: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only collapses the panel; nothing typed is written. The mode text stays until the next add
    ''' or modify sets it.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' ----------------------------------------------
        ' Cancelar
        ' ----------------------------------------------
        Me.Height = 268
        Me.FlexGrid.Focus()

    End Sub

    ''' <summary>
    ''' Fills the chapter combo with "&lt;RAIZ&gt;" first, for partidas without a parent. It then
    ''' adds the codes of all concepts flagged esCap, in query order, read through a separate
    ''' DataSet on pmt.cnn.
    ''' </summary>
    Private Sub LeerCapitulos()
        ' ------------------------------------------------------------
        '   Cargamos la lista de capítulos en el combobox
        ' ------------------------------------------------------------
        Dim SQL As String
        Dim cmd As OleDb.OleDbCommand
        Dim da As OleDb.OleDbDataAdapter

        Dim dsPart As DataSet
        Dim dv As DataView

        Me.cbCapitulo.Items.Clear()
        Me.cbCapitulo.Items.Add("<RAIZ>")

        SQL = "SELECT codigo FROM Conceptos WHERE [esCap]=True"
        cmd = New OleDb.OleDbCommand(SQL, pmt.cnn)

        da = New OleDb.OleDbDataAdapter(cmd)

        dsPart = New DataSet
        da.Fill(dsPart, "Capitulos")

        dv = New DataView(dsPart.Tables("Capitulos"))

        For i As Integer = 0 To dv.Count - 1
            Me.cbCapitulo.Items.Add(dv(i).Item("codigo"))
        Next

    End Sub

    ''' <summary>
    ''' Fills the partida combo with the children of the given chapter, ordered by posicion, as
    ''' "(posicion) codigo", e.g. "(3) ABC". cbPartida_TextChanged parses this same text, so the two
    ''' must change together.
    ''' </summary>
    Private Sub LeerPartidas(ByVal codigo_padre As String)
        ' ------------------------------------------------------------
        '   Cargamos la lista de partidas en el combobox
        ' ------------------------------------------------------------
        Dim SQL As String
        Dim cmd As OleDb.OleDbCommand
        Dim da As OleDb.OleDbDataAdapter

        Dim codigo As String

        Dim dsPart As DataSet
        Dim dv As DataView

        Dim idx_padre As Long
        Dim idx_hijo As Long

        Dim posicion As Integer

        Me.cbPartida.Items.Clear()

        ' ---- Leemos el identificador del concepto padre
        If codigo_padre = "<RAIZ>" Then
            ' The root entry maps to padre 0, the same value ActualizarDatos reads as "<RAIZ>".
            idx_padre = 0
        Else
            With pmt.Concepto(codigo_padre)
                idx_padre = .GetDataLong("idx")
            End With
        End If

        SQL = "SELECT hijo, posicion FROM Descomposiciones WHERE [padre]=" & idx_padre & " ORDER by posicion"
        cmd = New OleDb.OleDbCommand(SQL, pmt.cnn)

        da = New OleDb.OleDbDataAdapter(cmd)

        dsPart = New DataSet
        da.Fill(dsPart, "Capitulos")

        dv = New DataView(dsPart.Tables("Capitulos"))

        For i As Integer = 0 To dv.Count - 1
            posicion = CInt(dv(i).Item("posicion"))

            idx_hijo = CLng(dv(i).Item("hijo"))
            With pmt.Concepto(idx_hijo)
                codigo = .GetDataCodigo
            End With

            Me.cbPartida.Items.Add("(" & posicion & ") " & codigo)
        Next

    End Sub

    ''' <summary>
    ''' Handles both TextChanged and SelectedIndexChanged, so one pick can run it twice and reload
    ''' the partidas each time. Any chapter change first drops the chosen partida.
    ''' </summary>
    Private Sub cbCapitulo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCapitulo.TextChanged, cbCapitulo.SelectedIndexChanged
        ' ----------------------------------------------
        ' Cambio de capítulo
        ' ----------------------------------------------
        Try

            id_partida_actual = 0

            ' An empty chapter, as ActualizarDatos sets for rows without a partida, leaves the
            ' fields as they are.
            If Me.cbCapitulo.Text = "" Then Exit Sub

            ' Locked because the partida picked next supplies the description and price.
            Me.tbDescripcion.ReadOnly = True

            Me.tbPrecio.ReadOnly = True

            ' ---- Leemos las partidas
            LeerPartidas(Me.cbCapitulo.Text)

            ' The partida list opens only when the user changed the chapter, not while a grid row
            ' is being loaded.
            If Not leyendo_incidencias Then Me.cbPartida.DroppedDown = True

        Catch ex As Exception
            AddLog("frmIncidencias.cbCapitulo_TextChanged: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the partida text back into a Descomposiciones idx and fills the panel from it.
    ''' Example: chapter "&lt;RAIZ&gt;" with text "(3) ABC" gives padre 0, the idx of concept ABC
    ''' and posicion 3, which together select the partida.
    ''' </summary>
    Private Sub cbPartida_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPartida.TextChanged, cbPartida.SelectedIndexChanged
        ' -----------------------------------------------------------------
        ' Seleccionada una partida, leemos el texto
        ' -----------------------------------------------------------------
        Try

            id_partida_actual = 0
            If Me.cbCapitulo.Text = "" Then Exit Sub
            If Me.cbPartida.Text = "" Then Exit Sub

            Dim idx_padre As Long
            Dim idx_hijo As Long

            Dim codigo_padre As String
            Dim codigo_hijo As String
            Dim concepto_hijo As clsConcepto
            Dim nombre As String
            Dim SQL As String
            Dim cmd As OleDb.OleDbCommand
            Dim posicion As Integer

            Dim cantidad As Decimal
            Dim precio As Decimal
            Dim importe As Decimal

            Dim sFormato As String

            ' ---- Identificador del código padre
            codigo_padre = Me.cbCapitulo.Text
            If codigo_padre = "<RAIZ>" Then
                idx_padre = 0
            Else
                idx_padre = pmt.Concepto(codigo_padre).GetDataLong("idx")
            End If

            ' ---- Identificador del hijo
            codigo_hijo = Me.cbPartida.Text.Substring(Me.cbPartida.Text.IndexOf(" ") + 1)
            ' The code is everything after the first space, and the position is the digits between
            ' "(" and ")". This reverses the format built by LeerPartidas.
            concepto_hijo = pmt.Concepto(codigo_hijo)
            idx_hijo = concepto_hijo.GetDataLong("idx")

            posicion = CInt(Me.cbPartida.Text.Substring(1, Me.cbPartida.Text.IndexOf(")") - 1))

            ' ---- Obtenemos el identificador de la partida
            SQL = "SELECT idx FROM Descomposiciones " & _
                  " WHERE [padre]=" & idx_padre & _
                  " AND [hijo]=" & idx_hijo & _
                  " AND [posicion]=" & posicion
            cmd = New OleDb.OleDbCommand(SQL, pmt.cnn)
            ' With no matching row, ExecuteScalar returns Nothing, which CLng turns into 0.
            id_partida_actual = CLng(cmd.ExecuteScalar)

            ' ---- Texto
            '-------------------------------------------------------------------------
            With pmt.Partida(id_partida_actual)

                nombre = concepto_hijo.GetDataTextoCorto
                Me.tbDescripcion.Text = nombre

                ' ---- Cantidad
                '---------------------------------------------------------------------
                If concepto_hijo.esCapitulo Then
                    ' A chapter child gets no quantity. cantidad stays 0, so its importe below is
                    ' 0, and its price is the partida's imp_real.
                    Me.tbCantidad.Text = ""
                    ' ---- Precio
                    '---------------------------------------------------------------------
                    precio = .GetDataDecimal("imp_real")
                    If precio = 0 Then
                        Me.tbPrecio.Text = ""
                    Else
                        ' Format pattern with decDUO decimals; for example, decDUO 3 gives
                        ' "0.000".
                        sFormato = "0." & StrDup(decDUO, "0")
                        Me.tbPrecio.Text = Format(precio, sFormato)
                    End If
                Else
                    ' Other children take the quantity from the partida's cant_real and the unit
                    ' price from the concept's own row.
                    cantidad = .GetDataDecimal("cant_real")
                    If cantidad = 0 Then
                        Me.tbCantidad.Text = ""
                    Else
                        sFormato = "0." & StrDup(decDS, "0")
                        Me.tbCantidad.Text = Format(cantidad, sFormato)
                    End If

                    ' ---- Precio
                    '---------------------------------------------------------------------

                    SQL = "SELECT precio FROM Conceptos WHERE [codigo]=?"
                    cmd = New OleDb.OleDbCommand(SQL, pmt.cnn)
                    ' The code is passed as a parameter, not concatenated into the SQL.
                    cmd.Parameters.AddWithValue("@codigo", codigo_hijo)

                    precio = TDec(cmd.ExecuteScalar.ToString)
                    If precio = 0 Then
                        Me.tbPrecio.Text = ""
                    Else
                        sFormato = "0." & StrDup(decDUO, "0")
                        Me.tbPrecio.Text = Format(precio, sFormato)
                    End If
                End If

                ' ---- Importe
                importe = RoundDec(cantidad * precio, decDC)
                ' Set after tbCantidad and tbPrecio, whose handlers have already recomputed the
                ' importe, so this is the final value.
                sFormato = "0." & StrDup(decDC, "0")
                Me.tbImporte.Text = Format(importe, sFormato)
                '---------------------------------------------------------------------
            End With

            ' ---- Ponemos el foco en la cantidad
            '---------------------------------------------------------------------
            Me.tbCantidad.Focus()

        Catch ex As Exception
            AddLog("frmIncidencias.cbPartida_TextChanged: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts either '.' or ',' as the decimal key and rewrites it to simbolo_decimal, but
    ''' swallows it if the text already has one. For example, with simbolo_decimal ',' typing '.' in
    ''' "12" gives "12,", and a later ',' is ignored.
    ''' </summary>
    Private Sub tbCantidad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbCantidad.KeyPress
        ' ----------------------------------------------------------------------------------------
        ' Cantidad
        ' ----------------------------------------------------------------------------------------

        ' ---- Aseguramos que no haya más de un signo decimal
        '------------------------------------------------------------------------------
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If Me.tbCantidad.Text.Contains(simbolo_decimal) Then
                e.Handled = True
                Exit Sub
            Else
                e.KeyChar = simbolo_decimal
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps tbImporte equal to quantity times price, rounded with decDC. If either box is not
    ''' numeric, empty included, the importe shows 0 in the decDC format, e.g. "0.00" for decDC 2.
    ''' </summary>
    Private Sub tbCantidad_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCantidad.TextChanged
        ' ----------------------------------------------
        ' Modificamos el importe
        ' ----------------------------------------------
        Dim sFormato As String
        Dim importe As Decimal

        If IsNumeric(Me.tbCantidad.Text) And IsNumeric(Me.tbPrecio.Text) Then
            importe = RoundDec(TDec(Me.tbCantidad.Text) * TDec(Me.tbPrecio.Text), decDC)
        Else
            importe = 0
        End If

        sFormato = "0." & StrDup(decDC, "0")
        Me.tbImporte.Text = Format(importe, sFormato)

    End Sub

    ''' <summary>
    ''' Same decimal-key rule as tbCantidad_KeyPress, applied to the price box.
    ''' </summary>
    Private Sub tbPrecio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbPrecio.KeyPress
        ' ----------------------------------------------------------------------------------------
        ' Precio
        ' ----------------------------------------------------------------------------------------

        ' ---- Aseguramos que no haya más de un signo decimal
        '------------------------------------------------------------------------------
        If CStr(e.KeyChar) = "." Or CStr(e.KeyChar) = "," Then
            If Me.tbPrecio.Text.Contains(simbolo_decimal) Then
                e.Handled = True
                Exit Sub
            Else
                e.KeyChar = simbolo_decimal
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same calculation as tbCantidad_TextChanged, so editing either factor updates the importe.
    ''' </summary>
    Private Sub tbPrecio_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPrecio.TextChanged
        ' ----------------------------------------------
        ' Modificamos el importe
        ' ----------------------------------------------
        Dim sFormato As String
        Dim importe As Decimal

        If IsNumeric(Me.tbCantidad.Text) And IsNumeric(Me.tbPrecio.Text) Then
            importe = RoundDec(TDec(Me.tbCantidad.Text) * TDec(Me.tbPrecio.Text), decDC)
        Else
            importe = 0
        End If

        sFormato = "0." & StrDup(decDC, "0")
        Me.tbImporte.Text = Format(importe, sFormato)

    End Sub

    ''' <summary>
    ''' Works with KeyUp so that moving by keys leaves only the current row highlighted: data rows
    ''' are unselected before the move, and the new current row is selected after it.
    ''' </summary>
    Private Sub FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyDown
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then
            For i As Integer = 1 To Me.FlexGrid.Rows.Count - 1
                Me.FlexGrid.Rows(i).Selected = False
            Next
        End If
    End Sub

    Private Sub FlexGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexGrid.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.PageUp Then
            Me.FlexGrid.Rows(Me.FlexGrid.Row).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Works with MouseUp in the same way for clicks, and also forces the current column to 0 when
    ''' the button is pressed.
    ''' </summary>
    Private Sub FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseDown
        For i As Integer = 1 To Me.FlexGrid.Rows.Count - 1
            Me.FlexGrid.Rows(i).Selected = False
        Next
        Me.FlexGrid.Col = 0
    End Sub

    Private Sub FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FlexGrid.MouseUp
        For i As Integer = 1 To Me.FlexGrid.Rows.Count - 1
            Me.FlexGrid.Rows(i).Selected = False
        Next
        Me.FlexGrid.Rows(Me.FlexGrid.Row).Selected = True
    End Sub

    ''' <summary>
    ''' Loads each newly selected data row into the panel, skipping the header or no selection.
    ''' Focus then goes back to the grid, because cbPartida_TextChanged moves it to the quantity
    ''' box.
    ''' </summary>
    Private Sub FlexGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlexGrid.RowColChange
        Try

            If Me.FlexGrid.Row <= 0 Then Exit Sub

            Me.ActualizarDatos()

            Me.FlexGrid.Focus()

        Catch ex As Exception
            AddLog("frmHitos.FlexGrid_RowColChange: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which enables frmReportAP again.
    ''' </summary>
    Private Sub btCerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        Me.Close()
    End Sub
End Class
