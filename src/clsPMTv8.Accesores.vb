' Reads and writes project data held in the in-memory DataSet "dataset", and, where a row is not
' cached, in the OLE DB database reached through cnn. Each setter edits one row and then calls
' UpdateDataSet for that table so the change is written back. The attachment setters look the row
' up by key and, if it is not cached, load only that row with FillDataSet before editing it. The
' existence checks try the cached table first and then fall back to a COUNT query on the database.
' Totals and the chapter count go through Concepto(0), whose direct children SetProfundidad places
' at depth 1; SetProfundidad itself writes depths straight into the database after flushing and
' clearing the cached Conceptos rows.
Partial Public Class clsPMTv8
    Public Sub SetHito(ByVal id_hito As Long, ByVal descripcion As String, ByVal fecha As String, ByVal id_capitulo As Long)
        ' Matches on num through a text filter. When nothing matches, a new row is built with all
        ' four values and appended. Otherwise only description, date and chapter are overwritten.
        ' Either way the table is saved afterwards. For example, id_hito 7 with no cached row
        ' produces a new row with num=7.
        Dim fila() As DataRow = dataset.Tables("Hitos").Select("[num]='" & id_hito & "'")
        If fila.Length = 0 Then
            ReDim fila(0)
            fila(0) = dataset.Tables("Hitos").NewRow()
            fila(0)("num") = id_hito
            fila(0)("descripcion") = descripcion
            fila(0)("fecha") = fecha
            fila(0)("capitulo") = id_capitulo
            dataset.Tables("Hitos").Rows.Add(fila(0))
        Else
            fila(0)("descripcion") = descripcion
            fila(0)("fecha") = fecha
            fila(0)("capitulo") = id_capitulo
        End If
        UpdateDataSet("Hitos")
    End Sub

    Public Sub SetPosicionHito(ByVal id_hito As Long, ByVal posicion As Integer)
        ' Rows.Find needs a primary key on Hitos and is given the id as text. The milestone must
        ' already be cached: if Find returns Nothing, the BeginEdit call fails.
        Dim fila As DataRow = dataset.Tables("Hitos").Rows.Find(id_hito.ToString)
        fila.BeginEdit()
        fila("posicion") = posicion
        fila.EndEdit()
        UpdateDataSet("Hitos")
    End Sub

    Public Sub SetFechaAdjunto(ByVal id_adjunto As Long, ByVal fecha As String)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        ' Searches the cached Adjuntos rows by primary key. On a miss, only the row with that idx
        ' is loaded from the database and the search is repeated. If the database has no such row
        ' either, fila stays Nothing and the edit below fails.
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("fecha") = fecha
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetMD5Adjunto(ByVal id_adjunto As Long, ByVal md5 As String)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("md5") = md5
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetReferenciaAdjunto(ByVal id_adjunto As Long, ByVal id_referencia As Long)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("id_referencia") = id_referencia
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetPosicionAdjunto(ByVal id_adjunto As Long, ByVal posicion As Integer)
        ' Unlike the other attachment setters, this one calls NuevoCambio with an empty text
        ' before reading the row.
        NuevoCambio("")
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        ' The table is saved only when the position really changes. Setting 3 to 3 writes nothing,
        ' while setting 3 to 5 edits the row and calls UpdateDataSet.
        Dim old_pos As Integer = fila("posicion")
        If old_pos <> posicion Then
            fila.BeginEdit()
            fila("posicion") = posicion
            fila.EndEdit()
            UpdateDataSet("Adjuntos")
        End If
    End Sub

    Public Sub SetNombreAdjunto(ByVal id_adjunto As Long, ByVal nuevo_nombre As String)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("nombre_archivo") = nuevo_nombre
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetTituloAdjunto(ByVal id_adjunto As Long, ByVal nuevo_titulo As String)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("titulo") = nuevo_titulo
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetUrlAdjunto(ByVal id_adjunto As Long, ByVal url As String)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("url") = url
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetConceptoAdjunto(ByVal id_adjunto As Long, ByVal nuevo_id_concepto As Long)
        Dim dv As DataView = New DataView(dataset.Tables("Adjuntos"))
        dv.RowFilter = "[idx]='" & id_adjunto & "'"
        Dim fila As DataRow = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        If fila Is Nothing Then
            FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=" & id_adjunto)
            fila = dataset.Tables("Adjuntos").Rows.Find(id_adjunto)
        End If
        dv.Dispose()
        fila.BeginEdit()
        fila("id_concepto") = nuevo_id_concepto
        fila.EndEdit()
        UpdateDataSet("Adjuntos")
    End Sub

    Public Sub SetPlanTiempos(ByVal id_concepto As Long, ByVal campo As String, ByVal valor As Object)
        ' PlanTiempos is keyed by id_concepto. The campo argument names any column, and valor is
        ' stored as given. A new row receives only the key and that one field, leaving its other
        ' columns at their defaults.
        Dim fila As DataRow = dataset.Tables("PlanTiempos").Rows.Find(id_concepto)
        If fila Is Nothing Then
            fila = dataset.Tables("PlanTiempos").NewRow
            fila.BeginEdit()
            fila("id_concepto") = id_concepto
            fila(campo) = valor
            fila.EndEdit()
            dataset.Tables("PlanTiempos").Rows.Add(fila)
        Else
            fila.BeginEdit()
            fila(campo) = valor
            fila.EndEdit()
        End If
        UpdateDataSet("PlanTiempos")
    End Sub

    Public Sub DelPlanTiempos(ByVal id_concepto As Long)
        ' The row is kept rather than removed: both dates become empty text and both durations
        ' become 0. When no row exists, nothing is edited, but UpdateDataSet is still called.
        Dim fila As DataRow = dataset.Tables("PlanTiempos").Rows.Find(id_concepto)
        If fila IsNot Nothing Then
            fila.BeginEdit()
            fila("fecha_inicio") = ""
            fila("duracion_inicio") = 0
            fila("fecha_reanudacion") = ""
            fila("duracion_reanudacion") = 0
            fila.EndEdit()
        End If
        UpdateDataSet("PlanTiempos")
    End Sub

    Public Function GetPlanTiemposDecimal(ByVal id_concepto As Long, ByVal campo As String) As Decimal
        ' Looks in the cached rows only, through a numeric filter. A missing row gives 0;
        ' otherwise the field's text is converted by TDec.
        Dim fila() As DataRow = dataset.Tables("PlanTiempos").Select("[id_concepto]=" & id_concepto)
        If fila.Length = 0 Then
            Return 0
        Else
            GetPlanTiemposDecimal = TDec(fila(0)(campo).ToString)
        End If
    End Function

    ''' <summary>
    ''' A missing row or an empty field both return Nothing, which for Date is the default value
    ''' (midnight, 1 January of year 1). Any other text is converted with CDate, so it must be a
    ''' date readable in the current culture.
    ''' </summary>
    Public Function GetPlanTiemposDate(ByVal id_concepto As Long, ByVal campo As String) As Date
        Dim fila() As DataRow = dataset.Tables("PlanTiempos").Select("[id_concepto]=" & id_concepto)
        If fila.Length = 0 Then Return Nothing
        Dim st As String = fila(0)(campo).ToString
        If st = "" Then Return Nothing
        Return CDate(st)
    End Function

    Public Function GetOtrosDatos(ByVal campo As String, Optional ByVal valor_por_defecto As String = "") As String
        ' Returns the valor of the first cached row whose campo matches, or valor_por_defecto when
        ' none does.
        Dim fila() As DataRow = dataset.Tables("OtrosDatos").Select("[campo]='" & campo & "'")
        If fila.Length = 0 Then Return valor_por_defecto
        Return fila(0)("valor").ToString
    End Function


    ' PRESUPUESTOS DE MEDICIONES
    ' *******************************************************************************************************************

    Public Function totalTipo() As Decimal
        ' Each total is the corresponding sum over the decomposition of concept 0.
        Return Concepto(0).Descomposicion.GetSumaTipo()
    End Function

    Public Function totalReal() As Decimal
        Return Concepto(0).Descomposicion.GetSumaReal()
    End Function
    Public Function totalCertificado() As Decimal
        Return Concepto(0).Descomposicion.GetSumaCertificado()
    End Function

    ' PROYECTO
    ' ********************************************************************************************************************

    Public Function textoAdvertenciaCertificar() As String
        ' Builds the warning shown before editing a certificate. It inserts num_cert and
        ' totalCertificado, rounded by RoundDec to decDC decimals.
        Return "Está modificando la " & num_cert & "ª certificación." & ControlChars.CrLf & _
          " - Si lo que desea es empezar la siguiente certificación, porque ya tramitó la anterior (dedución a origen " & RoundDec(Me.totalCertificado, decDC) & ") " & _
          "pulse Cancelar y vaya a (Herramientas » Siguiente certificación) donde se guardará una copia integra de la certificación anterior." & ControlChars.CrLf & _
          " - En otro caso, pulse Aceptar para continuar modificando la certificación actual."
    End Function

    Public Function estaVacio() As Boolean
        ' Queries the database directly, not the cache. Rows with an empty codigo are not counted,
        ' so a project holding only such rows counts as empty.
        Dim sql As String = "SELECT COUNT(*) AS total FROM Conceptos WHERE [codigo]<>''"
        Dim cmd As New OleDb.OleDbCommand(sql, cnn)
        Return (CInt(cmd.ExecuteScalar) = 0)
    End Function

    Public Function Visitas(ByVal codigo_concepto As String) As Integer
        ' The code is passed as a parameter. ExecuteScalar returns Nothing when no row matches,
        ' which gives 0 visits; otherwise the value's text is converted by TInt.
        Dim sql As String = "SELECT visitas FROM Visitas WHERE [codigo]=?"
        Dim cmd As New OleDb.OleDbCommand(sql, cnn)
        cmd.Parameters.AddWithValue("@codigo", codigo_concepto)
        Dim obj As Object = cmd.ExecuteScalar
        If obj Is Nothing Then Return 0
        Return TInt(obj.ToString)
    End Function

    '*********************************************
    ' Funciones para obtener datos relacionados con
    ' los padres de la base de datos
    '*********************************************

    Public Function numeroCapitulos() As Integer
        ' The number of direct children in the decomposition of concept 0.
        Return Concepto(0).Descomposicion.numeroHijos
    End Function

    ' -------------------------------------------------------------------------------------------
    ' Funciones que cambian la estructura de la base de datos
    ' -------------------------------------------------------------------------------------------

    Public Sub SetProfundidad()
        ' Computes each concept's depth level by breadth-first passes in SQL.
        Dim hay_huecos As Boolean = False
        ' Pending cached edits are saved first and the cached rows cleared, because prof is
        ' rewritten by direct UPDATEs that cached rows would not reflect.
        UpdateDataSet("Conceptos")
        ClearDataSet("Conceptos")

        ' Every concept starts at 0, and direct children of concept 0 get depth 1.
        Ejecutar("UPDATE Conceptos SET [prof]=0")
        Ejecutar("UPDATE Conceptos SET [prof]=1 WHERE idx IN (SELECT hijo FROM Descomposiciones WHERE [padre]=0)")

        Dim nivel As Integer = 1
        ' Each pass n gives depth n to children of concepts at depth n-1, then checks whether any
        ' concept now has depth n. For root → chapter (1) → item (2) → sub-item (3), pass 4 finds
        ' nobody and the loop ends. A concept reached by several paths keeps the depth from the
        ' last pass that touched it. The loop ends only when a level comes back empty, so
        ' decompositions must not form a cycle.
        Do While Not hay_huecos
            nivel += 1
            Ejecutar("UPDATE Conceptos SET [prof]=" & nivel & " WHERE idx IN (SELECT hijo FROM Descomposiciones WHERE padre IN (SELECT idx FROM Conceptos WHERE [prof]=" & (nivel - 1) & "))")
            ' Lets the UI process pending messages during what can be a long sequence of updates.
            My.Application.DoEvents()
            ' Loads the ids at the new depth into a throwaway DataSet. An empty result sets
            ' hay_huecos and stops the loop.
            Dim sql As String = "SELECT idx FROM Conceptos WHERE [prof]=" & nivel
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Conceptos")
            Dim dv As New DataView(ds.Tables("Conceptos"))
            If dv.Count = 0 Then hay_huecos = True
        Loop
    End Sub

    Public Function Concepto(ByVal indice As Long) As clsConcepto
        ' Each call builds a new clsConcepto bound to this project; nothing is kept here between
        ' calls.
        Return New clsConcepto(indice, Me)
    End Function

    ''' <summary>
    ''' Same as above, but the concept is located by its code instead of its index.
    ''' </summary>
    Public Function Concepto(ByVal codigo As String) As clsConcepto
        Return New clsConcepto(codigo, Me)
    End Function

    ''' <summary>
    ''' Like Concepto, these factories return a new wrapper object on every call.
    ''' </summary>
    Public Function Partida(ByVal idx As Long) As clsPartida
        Return New clsPartida(idx, Me)
    End Function

    Public Function LineaM(ByVal idx As Long) As clsLineaM
        Return New clsLineaM(idx, Me)
    End Function

    Public Function LineaC(ByVal idx As Long) As clsLineaC
        Return New clsLineaC(idx, Me)
    End Function

    Public Function ExisteConcepto(ByVal codigo As String) As Boolean
        Dim dv As New DataView(dataset.Tables("Conceptos"))
        ' Single quotes are doubled so the code can sit inside the filter literal, for example O'B
        ' becomes 'O''B'. Exactly one cached match returns True. Zero or several matches fall
        ' through to a parameterised database count.
        dv.RowFilter = "[codigo]='" & codigo.Replace("'", "''") & "'"
        If dv.Count = 1 Then
            Return True
        Else
            Dim sql As String = "SELECT COUNT(*) AS total FROM Conceptos WHERE [codigo]=?"
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@codigo", codigo)
            Return CInt(cmd.ExecuteScalar) > 0
        End If
    End Function

    Public Function ExisteConcepto(ByVal id_concepto As Long) As Boolean
        Dim dv As New DataView(dataset.Tables("Conceptos"))
        ' The same cache-then-database check, keyed by numeric idx. The database is queried only
        ' when the cache does not hold exactly one row.
        dv.RowFilter = "[idx]=" & id_concepto
        If dv.Count = 1 Then
            Return True
        Else
            Dim sql As String = "SELECT COUNT(*) AS total FROM Conceptos WHERE [idx]=" & id_concepto
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            Return CInt(cmd.ExecuteScalar) > 0
        End If
    End Function

    Public Function ExistePartida(ByVal id_partida As Long) As Boolean
        Dim dv As New DataView(dataset.Tables("Descomposiciones"))
        ' The check is made against the Descomposiciones rows, keyed by their own idx.
        dv.RowFilter = "[idx]=" & id_partida
        If dv.Count = 1 Then
            Return True
        Else
            Dim sql As String = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [idx]=" & id_partida
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            Return CInt(cmd.ExecuteScalar) > 0
        End If
    End Function

    Public Function ExistePartida(ByVal id_padre As Long, ByVal id_hijo As Long, ByVal posicion As Integer) As Boolean
        Dim dv As New DataView(dataset.Tables("Descomposiciones"))
        ' A row counts only when parent, child and position all match. The same child at another
        ' position under the same parent is not a match.
        dv.RowFilter = "[padre]=" & id_padre & " AND [hijo]=" & id_hijo & " AND [posicion]=" & posicion
        If dv.Count = 1 Then
            Return True
        Else
            Dim sql As String = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & id_padre & " AND [hijo]=" & id_hijo & " AND [posicion]=" & posicion
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            Return CInt(cmd.ExecuteScalar) > 0
        End If
    End Function

    Public Function ExisteLineaM(ByVal id_linea As Long) As Boolean
        Dim dv As New DataView(dataset.Tables("LineasMedicion"))
        ' Measurement lines are checked by idx, first in the cache, then with a database count.
        dv.RowFilter = "[idx]=" & id_linea
        If dv.Count = 1 Then
            Return True
        Else
            Dim sql As String = "SELECT COUNT(*) AS total FROM LineasMedicion WHERE [idx]=" & id_linea
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            Return CInt(cmd.ExecuteScalar) > 0
        End If
    End Function

    Public Function ExisteLineaC(ByVal id_linea As Long) As Boolean
        Dim dv As New DataView(dataset.Tables("LineasCertificacion"))
        ' Certification lines follow the same pattern, using the LineasCertificacion table.
        dv.RowFilter = "[idx]=" & id_linea
        If dv.Count = 1 Then
            Return True
        Else
            Dim sql As String = "SELECT COUNT(*) AS total FROM LineasCertificacion WHERE [idx]=" & id_linea
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            Return CInt(cmd.ExecuteScalar) > 0
        End If
    End Function

End Class
