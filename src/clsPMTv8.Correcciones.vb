' Checks and repairs the budget data held in the OleDb database behind this class: it
' test-evaluates the formula and condition of every decomposition row, renumbers duplicated child
' positions, removes duplicated measurement lines, recomputes quantities and amounts, and replaces
' apostrophes in concept texts. The Corregir methods take a list string that they consume one node
' at a time with GetFirstNode and GetRightRoute until it is reduced to "/". Changes go through
' cached datasets that are written with UpdateDataSet and emptied with ClearDataSet, so later
' lookups read fresh rows; several methods finish with ActualizarPresupuesto. The Eliminar methods
' ask for confirmation, back up the budget file, run bulk SQL, then clear caches and refresh
' frmGrid1.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Partial Public Class clsPMTv8

    ''' <summary>
    ''' Evaluates the formula and condition text of every decomposition row and shows one message
    ''' box for each faulty expression, without itself writing any field. Errors are detected only
    ''' through the shared flag error_en_expresion, which the evaluators set, so the flag is reset
    ''' before each evaluation.
    ''' </summary>
    Public Sub ComprobarCondicionesFormulas()
        frmMain.Cursor = Cursors.WaitCursor
        frmMain.txtInfo.Text = "Comprobando descomposiciones... "

        Dim sql As String
        Dim cmd As OleDbCommand
        Dim ad As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView

        Dim idx, padre, hijo As Long
        Dim c, cPadre As clsConcepto
        Dim p As clsPartida
        Dim formula, condiciones As String
        Dim posicion As Integer
        Dim nRow As Integer

        ' The loop runs over this locally filled DataSet; the partida and concepts of each row are
        ' then fetched through Partida and Concepto.
        sql = "SELECT * FROM Descomposiciones"
        cmd = New OleDbCommand(sql, cnn)
        ad = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ad.Fill(ds, "Descomposiciones")
        dv = New DataView(ds.Tables("Descomposiciones"))

        frmMain.IniciarBarraProgreso(dv.Count)
        For nRow = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(nRow)
            padre = dv(nRow)("padre")
            hijo = dv(nRow)("hijo")
            c = Concepto(hijo)
            idx = dv(nRow)("idx")
            p = Partida(idx)
            formula = p.GetDataString("formula")
            condiciones = p.GetDataString("condiciones")

            ' Reset before the formula check so an error left over from an earlier row is not
            ' reported again.
            error_en_expresion = False
            ' Formulas of length 0 or 1 are skipped. A leading "#" is stripped before evaluation,
            ' so "#2*3" is evaluated as "2*3".
            If formula.Length > 1 Then
                If formula.StartsWith("#") Then
                    EvaluarExpresionFormula(formula.Substring(1), 100, 1)
                Else
                    EvaluarExpresionFormula(formula, 100, 1)
                End If
            End If
            If error_en_expresion Then
                ' For the message, hijo and padre are read again from the partida. A padre of 0
                ' marks the root, which has no concept, so "(raiz)" is shown instead of a code.
                hijo = p.GetDataLong("hijo")
                c = Concepto(hijo)
                padre = p.GetDataLong("padre")
                posicion = p.GetDataPosicion()
                If padre = 0 Then
                    MessageBox.Show("Fórmula: " & formula & " " & vbCrLf & "Padre: (raiz)" & vbCrLf & "Hijo:" & c.GetDataCodigo() & vbCrLf & "Posición: " & posicion, "Formula incorrecta")
                Else
                    cPadre = Concepto(padre)
                    MessageBox.Show("Fórmula: " & formula & " " & vbCrLf & "Padre: " & cPadre.GetDataCodigo() & vbCrLf & "Hijo:" & c.GetDataCodigo() & vbCrLf & "Posición: " & posicion, "Formula incorrecta")
                End If
            End If

            ' Empty conditions are skipped, and the flag is reset again so a formula error is not
            ' reported a second time as a condition error.
            If condiciones <> "" Then
                error_en_expresion = False
                EvaluarExpresionBooleana(condiciones, 100, 1)
                If error_en_expresion Then
                    hijo = p.GetDataLong("hijo")
                    c = Concepto(hijo)
                    padre = p.GetDataLong("padre")
                    posicion = p.GetDataPosicion()
                    If padre = 0 Then
                        MessageBox.Show("Condición: " & condiciones & " " & vbCrLf & "Padre: (raiz)" & vbCrLf & "Hijo:" & c.GetDataCodigo() & vbCrLf & "Posición: " & posicion, "Condición incorrecta")
                    Else
                        cPadre = Concepto(padre)
                        MessageBox.Show("Condición: " & condiciones & " " & vbCrLf & "Padre: " & cPadre.GetDataCodigo() & vbCrLf & "Hijo:" & c.GetDataCodigo() & vbCrLf & "Posición: " & posicion, "Condición incorrecta")
                    End If
                End If
            End If
            ' Both cached datasets are emptied after every row, and DoEvents lets the form repaint
            ' and the progress bar advance during a long scan.
            ClearDataSet("Conceptos")
            ClearDataSet("Descomposiciones")
            My.Application.DoEvents()
        Next
        ' Fills the bar to 100% before it is hidden.
        frmMain.AsignarPorcentajeProgreso(dv.Count)
        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' For each concept in the list, it first renumbers children that share a position. Then, for a
    ''' non-chapter concept whose decomposition fails esCorrecta, it recomputes each child's
    ''' imp_real and refreshes the concept's price. Each concept is flagged esNuevo, and the budget
    ''' is updated once at the end.
    ''' </summary>
    Public Sub CorregirDescomposiciones(ByVal conceptos_incorrectos As String)
        Dim lista As String = conceptos_incorrectos

        Dim cantidad As Decimal
        Dim c, cHijo, cPadre As clsConcepto
        Dim desc As clsDescomposicion
        Dim factor As Decimal
        Dim idx, hijo, padre, idxPartida As Long
        Dim importe, impAnterior As Decimal
        Dim n As Integer
        Dim p As clsPartida
        Dim pos, posAnterior As Integer
        Dim precio As Decimal
        Dim ultima As Integer

        ' The loop ends only when GetRightRoute has reduced the list to exactly "/".
        Do While lista <> "/"
            idx = CLng(GetFirstNode(lista))
            c = Concepto(idx)
            desc = c.Descomposicion()
            If Not desc.esCorrectaPosicionalmente() Then
                posAnterior = 0
                ' Duplicated positions are moved after the current last one, so existing numbering
                ' is not disturbed.
                ultima = desc.ultimaPosicion()
                ' Each pass moves only the first duplicate it finds and then reloads, so k
                ' duplicates take k passes. The comparison with the previous row finds a duplicate
                ' only when data_view lists children in position order. Example: positions 1,2,2,3
                ' with ultima 3; the row at index 2 matches posAnterior 2, becomes 4, and the next
                ' pass sees 1,2,3,4.
                Do While Not desc.esCorrectaPosicionalmente()
                    posAnterior = 0
                    For n = 0 To desc.numeroHijos() - 1
                        idxPartida = desc.data_view(n)("idx")
                        p = Partida(idxPartida)
                        pos = desc.data_view(n)("posicion")
                        If pos = posAnterior Then
                            p.SetDataInteger("posicion", ultima + 1)
                            ultima = ultima + 1
                            Exit For
                        End If
                        posAnterior = pos
                    Next
                    ' The change is written and the decomposition reloaded, so the next
                    ' esCorrectaPosicionalmente check sees the new position.
                    UpdateDataSet("Descomposiciones")
                    ClearDataSet("Descomposiciones")
                    desc = c.Descomposicion()
                Loop
                desc = c.Descomposicion()
            End If
            ' Chapters keep their child amounts and get no price update.
            If Not c.esCapitulo() Then
                If Not desc.esCorrecta() Then
                    For n = 0 To desc.numeroHijos() - 1
                        idxPartida = desc.data_view(n)("idx")
                        p = Partida(idxPartida)
                        hijo = desc.data_view(n)("hijo")
                        cHijo = Concepto(hijo)
                        padre = desc.data_view(n)("padre")
                        cPadre = Concepto(padre)
                        ' Percentage children are skipped and keep their stored imp_real.
                        If Not cHijo.esPorcentaje() Then
                            impAnterior = p.GetDataDecimal("imp_real")
                            factor = p.GetDataDecimal("factor")
                            ' A factor of 0 is treated as 1, so an empty factor does not zero the
                            ' amount.
                            If factor = 0 Then factor = 1
                            cantidad = p.GetDataDecimal("cant_real")
                            precio = cHijo.GetDataPrecio()
                            If cPadre.esCapitulo() Then
                                ' Two-stage rounding: factor*cantidad is rounded to decDS under a
                                ' chapter or to decDRS otherwise, then times price is rounded to
                                ' decDI. Example with 2 decimals: 1*2.3456 gives 2.35, times a
                                ' price of 10 gives 23.50.
                                importe = RoundDec(RoundDec(factor * cantidad, decDS) * precio, decDI)
                            Else
                                importe = RoundDec(RoundDec(factor * cantidad, decDRS) * precio, decDI)
                            End If
                            ' Writes only when the value differs, which avoids needless row
                            ' changes.
                            If importe <> impAnterior Then p.SetDataDecimal("imp_real", importe)
                        End If
                    Next
                End If
                ' Runs after the child amounts are rewritten, so the price is rebuilt from the
                ' corrected imp_real values.
                c.ActualizarPrecio()
            End If
            ' Every listed concept is flagged, chapters included.
            c.SetDataBoolean("esNuevo", True)
            lista = GetRightRoute(lista)
        Loop
        ActualizarPresupuesto()
    End Sub
    ''' <summary>
    ''' For each partida, deletes measurement lines that repeat another line's posicion and keeps
    ''' the one with the lowest idx. It then brings cant_real into line with the sum of the
    ''' remaining lines.
    ''' </summary>
    Public Sub CorregirMediciones(ByVal partidas_incorrectas As String)
        Dim lista As String = partidas_incorrectas

        Dim sql As String
        Dim cmd As OleDbCommand
        Dim ad As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView

        Dim idx, idxLinea As Long
        Dim nRow As Integer
        Dim linea As clsLineaM
        Dim lineas As clsLineasMedicion
        Dim p As clsPartida
        Dim posicion As Integer
        Dim suma As Decimal

        Do While lista <> "/"
            idx = CLng(GetFirstNode(lista))
            p = Partida(idx)
            lineas = p.LineasMedicion()

            sql = "SELECT idx FROM LineasMedicion WHERE [partida]=" & idx & " ORDER BY idx"
            cmd = New OleDbCommand(sql, cnn)
            ad = New OleDbDataAdapter(cmd)
            ds = New DataSet
            ad.Fill(ds, "Lineas")
            dv = New DataView(ds.Tables("Lineas"))

            For nRow = 0 To dv.Count - 1
                idxLinea = dv(nRow)("idx")
                If ExisteLineaM(idxLinea) Then
                    linea = LineaM(idxLinea)
                    posicion = linea.GetDataInteger("posicion")
                    ' Runs straight against the database, outside the cached LineasMedicion
                    ' dataset.
                    sql = "DELETE FROM LineasMedicion WHERE ([partida]=" & idx & " AND [posicion]=" & posicion & " AND [idx]>" & idxLinea & ")"
                    cmd = New OleDbCommand(sql, cnn)
                    cmd.ExecuteNonQuery()
                End If
            Next
            ' Flushing and clearing the cache makes the following LineasMedicion call reload the
            ' lines without the deleted rows.
            UpdateDataSet("LineasMedicion")
            ClearDataSet("LineasMedicion")

            ' The partida is fetched again after the cache was cleared.
            p = Partida(idx)
            suma = p.LineasMedicion().GetSuma()
            ' A zero sum removes all measurement lines through Eliminar. Otherwise cant_real is
            ' set to the sum, but only when it differs.
            If suma = 0 Then
                p.LineasMedicion().Eliminar()
            Else
                If suma <> p.GetDataDecimal("cant_real") Then p.SetDataCantidad("cant_real", p.LineasMedicion().GetSuma())
            End If
            lista = GetRightRoute(lista)
        Loop
    End Sub
    ''' <summary>
    ''' Reconciles certification lines with the partida: a zero sum removes them all, any other sum
    ''' is written to cant_cert without comparing first. Duplicate lines are not removed here.
    ''' </summary>
    Public Sub CorregirCertificaciones(ByVal partidas_incorrectas As String)
        Dim lista As String = partidas_incorrectas
        Do While lista <> "/"
            Dim idx As Long = CLng(GetFirstNode(lista))
            Dim p As clsPartida = Partida(idx)
            Dim suma As Decimal = p.LineasCertificacion().GetSuma()
            If suma = 0 Then
                p.LineasCertificacion().Eliminar()
            Else
                p.SetDataCantidad("cant_cert", p.LineasCertificacion().GetSuma())
            End If
            lista = GetRightRoute(lista)
        Loop
    End Sub
    ''' <summary>
    ''' Recomputes imp_tipo for each listed partida as cant_tipo times the child concept's price,
    ''' with no factor and one rounding: to decDC when the parent is a chapter, otherwise to decDI.
    ''' </summary>
    Public Sub CorregirImportesTipo(ByVal partidas_incorrectas As String)
        Dim lista As String = partidas_incorrectas

        Dim cantidad As Decimal
        Dim cHijo, cPadre As clsConcepto
        Dim hijo, padre As Long
        Dim importe, impAnterior As Decimal

        Do While lista <> "/"
            Dim idx As Long = CLng(GetFirstNode(lista))
            Dim p As clsPartida = Partida(idx)
            p = Partida(idx)
            hijo = p.GetDataLong("hijo")
            padre = p.GetDataLong("padre")
            cHijo = Concepto(hijo)
            Dim precio As Decimal = cHijo.GetDataPrecio()
            cPadre = Concepto(padre)
            cantidad = p.GetDataDecimal("cant_tipo")
            If cPadre.esCapitulo() Then
                importe = RoundDec(cantidad * precio, decDC)
            Else
                importe = RoundDec(cantidad * precio, decDI)
            End If
            impAnterior = p.GetDataDecimal("imp_tipo")
            ' Only a changed amount is written, and then the parent concept is flagged esNuevo.
            If importe <> impAnterior Then
                p.SetDataDecimal("imp_tipo", importe)
                cPadre.SetDataBoolean("esNuevo", True)
            End If
            ' Each partida's changes are flushed and the caches emptied before the next partida is
            ' read.
            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Descomposiciones")
            lista = GetRightRoute(lista)
        Loop
        ActualizarPresupuesto()
    End Sub
    ''' <summary>
    ''' Same calculation as CorregirImportesTipo, using cant_cert and writing imp_cert, with the
    ''' same chapter rounding to decDC and otherwise to decDI.
    ''' </summary>
    Public Sub CorregirImportesCert(ByVal partidas_incorrectas As String)
        Dim lista As String = partidas_incorrectas

        Dim cantidad As Decimal
        Dim cHijo, cPadre As clsConcepto
        Dim hijo, padre As Long
        Dim importe, impAnterior As Decimal

        Do While lista <> "/"
            Dim idx As Long = CLng(GetFirstNode(lista))
            Dim p As clsPartida = Partida(idx)
            p = Partida(idx)
            hijo = p.GetDataLong("hijo")
            padre = p.GetDataLong("padre")
            cHijo = Concepto(hijo)
            Dim precio As Decimal = cHijo.GetDataPrecio()
            cPadre = Concepto(padre)
            cantidad = p.GetDataDecimal("cant_cert")
            If cPadre.esCapitulo() Then
                importe = RoundDec(cantidad * precio, decDC)
            Else
                importe = RoundDec(cantidad * precio, decDI)
            End If
            impAnterior = p.GetDataDecimal("imp_cert")
            ' Only a changed amount is written, and then the parent is flagged esNuevo.
            If importe <> impAnterior Then
                p.SetDataDecimal("imp_cert", importe)
                cPadre.SetDataBoolean("esNuevo", True)
            End If
            ' Flushed and cleared for each partida, as in the type-amount correction.
            UpdateDataSet("Conceptos")
            ClearDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Descomposiciones")
            lista = GetRightRoute(lista)
        Loop
        ActualizarPresupuesto()
    End Sub
    ''' <summary>
    ''' Replaces every apostrophe in short and long concept texts with a period; for example "Muro
    ''' d'obra" becomes "Muro d.obra".
    ''' </summary>
    Public Sub CorregirTextos()
        Dim sql As String
        Dim cmd As OleDbCommand
        Dim ad As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView

        Dim c As clsConcepto
        Dim idx As Long
        Dim nRow As Integer
        Dim textoCorto, textoLargo As String

        ' The % wildcard finds any short text that contains an apostrophe. The doubled quotes put
        ' that pattern inside double quotes in the SQL.
        sql = "SELECT idx FROM Conceptos WHERE textocorto LIKE ""%'%"""
        cmd = New OleDbCommand(sql, cnn)
        ad = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ad.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        For nRow = 0 To dv.Count - 1
            idx = dv(nRow)("idx")
            c = Concepto(idx)
            textoCorto = c.GetDataTextoCorto()
            c.SetDataString("textocorto", textoCorto.Replace("'", "."))
        Next

        ' The same pass for long texts, using a new DataSet filled under the same table name.
        sql = "SELECT idx FROM Conceptos WHERE textolargo LIKE ""%'%"""
        cmd = New OleDbCommand(sql, cnn)
        ad = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ad.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        For nRow = 0 To dv.Count - 1
            idx = dv(nRow)("idx")
            c = Concepto(idx)
            textoLargo = c.GetDataTextoLargo()
            c.SetDataString("textolargo", textoLargo.Replace("'", "."))
        Next
    End Sub

    ''' <summary>
    ''' Sets cant_tipo and imp_tipo to Null in every decomposition row after the user confirms.
    ''' </summary>
    Public Sub EliminarCantidadesTipo()
        Dim opcion As DialogResult = MessageBox.Show("Va a eliminar todas las cantidades del presupuesto tipo, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Only an explicit No cancels; any other answer goes on.
        If opcion = DialogResult.No Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        ' The backup is taken before any SQL runs, so the file can be restored if the wipe is
        ' unwanted.
        BackupArchivo(titulo, rutaPresupuesto, False, False) 'hacemos un backup

        Ejecutar("UPDATE Descomposiciones SET [cant_tipo]=Null, [imp_tipo]=Null")
        ' The cache is cleared because the UPDATE went straight to the database.
        ClearDataSet("Descomposiciones")
        ' Refreshes the grid at its current row and column, and reloads the decomposition,
        ' measurement and certification panes so they show the changed data.
        Call frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Call frmGrid1.ActualizarDescomposicion()
        Call frmGrid1.ActualizarLineasMedicion()
        Call frmGrid1.ActualizarLineasCertificacion()
        frmMain.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Clears real quantities in stages: chapters are found first, then their child rows are
    ''' zeroed, and finally all measurement lines are deleted.
    ''' </summary>
    Public Sub EliminarCantidadesReal()
        Dim opcion As DialogResult = MessageBox.Show("Va a eliminar todas las cantidades del presupuesto real, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If opcion = DialogResult.No Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        BackupArchivo(pmt.titulo, rutaPresupuesto, False, False) 'hacemos un backup

        Dim sql As String
        Dim cmd As OleDbCommand
        Dim ad As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView

        Dim idx As Long
        Dim nRow As Integer

        ' Only rows whose padre is a chapter get cant_real and imp_real set to 0. Rows under
        ' non-chapter concepts keep their real quantities.
        sql = "SELECT idx FROM Conceptos WHERE [esCap]=True"
        cmd = New OleDbCommand(sql, cnn)
        ad = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ad.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        For nRow = 0 To dv.Count - 1
            idx = dv(nRow)("idx")
            Ejecutar("UPDATE Descomposiciones SET [cant_real]=0, [imp_real]=0 WHERE [padre]=" & idx)
            ' Rows whose child is a chapter get only imp_real set to 0.
            Ejecutar("UPDATE Descomposiciones SET [imp_real]=0 WHERE [hijo]=" & idx)
        Next
        ' Deletes measurement lines for every partida, not only those under chapters.
        Ejecutar("DELETE * FROM LineasMedicion")
        ClearDataSet("LineasMedicion")
        ClearDataSet("Descomposiciones")
        Call frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Call frmGrid1.ActualizarDescomposicion()
        Call frmGrid1.ActualizarLineasMedicion()
        Call frmGrid1.ActualizarLineasCertificacion()
        frmMain.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets cant_cert and imp_cert to Null everywhere and deletes every certification line.
    ''' </summary>
    Public Sub EliminarCantidadesCertificado()
        Dim opcion As DialogResult = MessageBox.Show("Va a eliminar todas las cantidades del presupuesto certificado, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If opcion = DialogResult.No Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        BackupArchivo(titulo, rutaPresupuesto, False, False) 'hacemos un backup

        Ejecutar("UPDATE Descomposiciones SET [cant_cert]=Null, [imp_cert]=Null")
        Ejecutar("DELETE * FROM LineasCertificacion")
        ClearDataSet("LineasCertificacion")
        ClearDataSet("Descomposiciones")
        Call frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Call frmGrid1.ActualizarDescomposicion()
        Call frmGrid1.ActualizarLineasMedicion()
        Call frmGrid1.ActualizarLineasCertificacion()
        frmMain.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Removes the decompositions of all non-chapter concepts, then deletes concepts that no longer
    ''' appear as a child anywhere.
    ''' </summary>
    Public Sub EliminarDescomposiciones()
        Dim opcion As DialogResult = MessageBox.Show("Va a eliminar todas las descomposiciones de los precios, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If opcion = DialogResult.No Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        BackupArchivo(titulo, rutaPresupuesto, False, False) 'hacemos un backup

        Dim sql As String
        Dim cmd As OleDbCommand
        Dim ad As OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView

        Dim idx As Long
        Dim c As clsConcepto
        Dim nRow As Integer

        ' Only non-chapter concepts are selected, so chapter structure rows are kept.
        sql = "SELECT idx FROM Conceptos WHERE [esCap]=False"
        cmd = New OleDbCommand(sql, cnn)
        ad = New OleDbDataAdapter(cmd)
        ds = New DataSet
        ad.Fill(ds, "Conceptos")
        dv = New DataView(ds.Tables("Conceptos"))

        For nRow = 0 To dv.Count - 1
            idx = dv(nRow)("idx")
            c = Concepto(idx)
            Ejecutar("DELETE * FROM Descomposiciones WHERE [padre]=" & idx)
        Next
        ' Must run after the deletions above: children of the removed decompositions only become
        ' orphans once those rows are gone, and then this deletes them.
        Ejecutar("DELETE * FROM Conceptos WHERE (NOT [idx] IN (SELECT [hijo] FROM Descomposiciones))")
        ClearDataSet("Conceptos")
        ClearDataSet("Descomposiciones")
        Call frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Call frmGrid1.ActualizarDescomposicion()
        Call frmGrid1.ActualizarLineasMedicion()
        Call frmGrid1.ActualizarLineasCertificacion()
        frmMain.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets every concept price and every real, type and certified amount to 0, while quantities
    ''' stay as they are.
    ''' </summary>
    Public Sub EliminarPrecios()
        Dim opcion As DialogResult = MessageBox.Show("Va a poner a 0 todos los precios del presupuesto, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If opcion = DialogResult.No Then Exit Sub
        frmMain.Cursor = Cursors.WaitCursor
        BackupArchivo(titulo, rutaPresupuesto, False, False) 'hacemos un backup

        Ejecutar("UPDATE Conceptos SET [precio]=0")
        Ejecutar("UPDATE Descomposiciones SET [imp_real]=0, [imp_tipo]=0, [imp_cert]=0")
        ClearDataSet("Conceptos")
        ClearDataSet("Descomposiciones")
        Call frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        Call frmGrid1.ActualizarDescomposicion()
        Call frmGrid1.ActualizarLineasMedicion()
        Call frmGrid1.ActualizarLineasCertificacion()

        ' After the wipe, the user is told which print option makes zero-amount items appear in
        ' printouts.
        Dim msg As String
        msg = "Para que al imprimir aparezcan las partidas sin importe deberá activar la opción:" & vbCrLf & _
        "Archivo / Configuración del presupuesto / Opciones de impresión / Mostrar conceptos con importe nulo"
        MessageBox.Show(msg, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        frmMain.Cursor = Cursors.Default
    End Sub
End Class
