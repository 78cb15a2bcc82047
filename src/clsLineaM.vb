''' <summary>
''' Wraps one row of the LineasMedicion table in the parent clsPMTv8 dataset, mirroring clsLineaC.
''' Unlike clsLineaC, it evaluates formulas with the REAL context and logs through AddLog when the
''' row cannot be found. The constructor finds or loads the row and caches partida and posicion for
''' deletion and undo. Each change path first appends a snapshot to the shared CambiosDH table and
''' only then writes the row. Deletion also renumbers the partida's remaining measurement lines, and
''' GetParcial derives the amount from a formula in descripcion or from the product of the non-zero
''' dimensions.
''' </summary>
Public Class clsLineaM
    Private idx As Long

    Private idPartida As Long
    Private posicion As Integer

    Private pmt_padre As clsPMTv8

    Public datos As datosLineaM
    Public data_row As DataRow

    ''' <summary>
    ''' Searches the loaded table by key and falls back to loading just this row with FillDataSet.
    ''' On a second miss it writes the index to the log before throwing.
    ''' </summary>
    Public Sub New(ByVal indice As Long, ByRef pmtPadre As clsPMTv8)
        idx = indice

        pmt_padre = pmtPadre

        data_row = pmt_padre.dataset.Tables("LineasMedicion").Rows.Find(indice)

        If data_row Is Nothing Then
            pmt_padre.FillDataSet("LineasMedicion", "SELECT * FROM LineasMedicion WHERE [idx]=" & indice)
            data_row = pmt_padre.dataset.Tables("LineasMedicion").Rows.Find(indice)
            If data_row Is Nothing Then
                AddLog("clsLineaM.New: " & indice.ToString)
                Dim e As New Exception("clsLineaM.New: " & indice.ToString)
                Throw e
            End If
        End If

        ' Read once: an empty partida gives -1 and an empty posicion 0, and these copies are what
        ' Eliminar and the undo records use.
        idPartida = Me.GetDataLong("partida")
        posicion = Me.GetDataInteger("posicion")
    End Sub

    ''' <summary>
    ''' Null fields read as empty text and return -1 here, while the integer and decimal readers
    ''' return 0 for them; a non-numeric value throws during the implicit conversion.
    ''' </summary>
    Public Function GetDataLong(ByVal campo As String) As Long
        If data_row.Item(campo).ToString = "" Then
            Return -1
        Else
            Return data_row.Item(campo)
        End If
    End Function

    Public Function GetDataInteger(ByVal campo As String) As Integer
        If data_row.Item(campo).ToString = "" Then
            Return 0
        Else
            Return data_row.Item(campo)
        End If
    End Function

    Public Function GetDataDecimal(ByVal campo As String) As Decimal
        If data_row.Item(campo).ToString = "" Then
            Return 0
        Else
            Return data_row.Item(campo)
        End If
    End Function

    Public Function GetDataAdjuntos() As String
        Return data_row.Item("adjuntos").ToString
    End Function

    Public Function GetDataString(ByVal campo As String) As String
        Return data_row.Item(campo).ToString
    End Function

    ''' <summary>
    ''' Logs the new value and the old one, read through GetDataDecimal, before writing, so undo
    ''' sees the value as it was.
    ''' </summary>
    Public Sub SetDataDecimal(ByVal campo As String, ByVal valor As Decimal)
        SaveUndo_Modificar(campo, valor.ToString, GetDataDecimal(campo).ToString)

        data_row.Item(campo) = valor
    End Sub

    Public Sub SetDataInteger(ByVal campo As String, ByVal valor As Integer)
        SaveUndo_Modificar(campo, valor.ToString, GetDataInteger(campo).ToString)

        data_row.Item(campo) = valor
    End Sub

    Public Sub SetDataString(ByVal campo As String, ByVal valor As String)
        SaveUndo_Modificar(campo, valor, data_row.Item(campo).ToString)

        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' SaveUndo_Actualizar reads the row as the old state, so it has to run before any of datos is
    ''' written; the writes then happen inside one BeginEdit/EndEdit pair.
    ''' </summary>
    Public Sub SetDatos()
        SaveUndo_Actualizar()

        data_row.BeginEdit()

        data_row.Item("descripcion") = datos.descripcion
        data_row.Item("ud") = datos.ud
        data_row.Item("longitud") = datos.longitud
        data_row.Item("anchura") = datos.anchura
        data_row.Item("altura") = datos.altura
        data_row.Item("parcial") = datos.parcial
        data_row.Item("tipo") = datos.tipo
        data_row.Item("modificado") = datos.modificado
        data_row.Item("adjuntos") = datos.adjuntos

        data_row.EndEdit()
    End Sub

    Public Function GetParcial() As Decimal
        Dim ud As Decimal
        Dim longitud As Decimal
        Dim anchura As Decimal
        Dim altura As Decimal

        Dim func As String
        Dim pi As Double

        ' Prefix keywords are tried in the order IGUAL, DOBLE, TRIPLE, A DEDUCIR, DE, and each is
        ' cut by its own length before the rest is evaluated. A DEDUCIR negates, so an expression
        ' worth 5 gives -5, and DE scales by ud. The first character of descripcion is always
        ' skipped, so an empty descripcion makes Substring throw.
        If GetDataInteger("tipo") = ETipoLinea.Formula Then
            func = GetDataString("descripcion").Substring(1).TrimStart()

            If func.StartsWith("IGUAL") Then
                func = func.Substring(5)
                GetParcial = EvaluarExpresionAlgebraica(func, "REAL")
            ElseIf func.StartsWith("DOBLE") Then
                func = func.Substring(5)
                GetParcial = 2 * EvaluarExpresionAlgebraica(func, "REAL")
            ElseIf func.StartsWith("TRIPLE") Then
                func = func.Substring(6)
                GetParcial = 3 * EvaluarExpresionAlgebraica(func, "REAL")
            ElseIf func.StartsWith("A DEDUCIR") Then
                func = func.Substring(9)
                GetParcial = -1 * EvaluarExpresionAlgebraica(func, "REAL")
            ElseIf func.StartsWith("DE") Then
                func = func.Substring(2)
                ud = Me.GetDataDecimal("ud")
                GetParcial = ud * EvaluarExpresionAlgebraica(func, "REAL")
            Else
                ud = Me.GetDataDecimal("ud")
                longitud = Me.GetDataDecimal("longitud")
                anchura = Me.GetDataDecimal("anchura")
                altura = Me.GetDataDecimal("altura")

                ' Letters a to d stand for ud, longitud, anchura and altura, and p stands for PI;
                ' each is replaced by its number surrounded by spaces, then commas become dots.
                ' With ud 4 and altura 0,5 the text 'a*d' becomes ' 4 * 0.5 '.
                func = func.Replace("a", " " & ud.ToString & " ")
                func = func.Replace("b", " " & longitud.ToString & " ")
                func = func.Replace("c", " " & anchura.ToString & " ")
                func = func.Replace("d", " " & altura.ToString & " ")
                pi = modVarTypes.PI
                func = func.Replace("p", " " & pi.ToString & " ")
                func = func.Replace(",", ".")
                GetParcial = EvaluarExpresionAlgebraica(func, "REAL")
            End If

            ' A raised error_en_expresion flag makes the line worth 0; otherwise the result is
            ' rounded to decDS places.
            If error_en_expresion Then
                Return 0
            Else
                GetParcial = RoundDec(GetParcial, decDS)
            End If
        Else
            ud = Me.GetDataDecimal("ud")
            longitud = Me.GetDataDecimal("longitud")
            anchura = Me.GetDataDecimal("anchura")
            altura = Me.GetDataDecimal("altura")

            ' Plain lines multiply only the non-zero dimensions, starting from 1: ud 3 with
            ' everything else 0 gives 3, and only all four at zero gives 0.
            If ud = 0 And longitud = 0 And anchura = 0 And altura = 0 Then Return 0

            GetParcial = 1
            If ud <> 0 Then GetParcial *= ud
            If longitud <> 0 Then GetParcial *= longitud
            If anchura <> 0 Then GetParcial *= anchura
            If altura <> 0 Then GetParcial *= altura

            GetParcial = RoundDec(GetParcial, decDS)
        End If
    End Function

    ''' <summary>
    ''' The snapshot must be read before Delete makes the row's fields unreadable, and the
    ''' renumbering uses the cached posicion because the row is gone by then.
    ''' </summary>
    Public Sub Eliminar()
        SaveUndo_Eliminar()

        data_row.Delete()

        pmt_padre.UpdateDataSet("LineasMedicion")

        Dim partida As clsPartida = pmt_padre.Partida(idPartida)
        partida.LineasMedicion().DecrementarPosiciones(posicion)
    End Sub

    ''' <summary>
    ''' Returns without recording when frmGrid1 is closed or grabar_deshacer is false; otherwise
    ''' writes one MODIFICAR record holding idx, the field name, the new value and the previous
    ''' value as tagged text.
    ''' </summary>
    Public Sub SaveUndo_Modificar(ByVal campo As String, ByVal valor As String, ByVal anterior As String)
        If Not isOpen("frmGrid1") Or grabar_deshacer = False Then Exit Sub
        LimpiarDeshacer()

        ' MODIFICAR campos FROM LineasMedicion WHERE idx=Y

        Dim campos As String = ""
        campos &= "<idx>" & idx & "</idx>"
        campos &= "<campo>" & campo & "</campo>"
        campos &= "<valor>" & valor & "</valor>"
        campos &= "<anterior>" & anterior & "</anterior>"

        ' idx_deshacer and numDH_subId advance after each record, so successive records within one
        ' numUndo step get increasing keys.
        Dim id As Long = pmt_padre.idx_deshacer
        Dim dahRow As DataRow
        dahRow = pmt_padre.dataset.Tables("CambiosDH").NewRow
        With dahRow
            .BeginEdit()
            .Item("idx") = id
            .Item("id") = numUndo
            .Item("tabla") = "LineasMedicion"
            .Item("operacion") = dhMODIFICAR
            .Item("campos") = campos
            .Item("subId") = numDH_subId
            .EndEdit()
        End With
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dahRow)
        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' The anterior and datos lists carry the same nine fields in the same order, each followed by
    ''' a pipe, so a reader can split both identically.
    ''' </summary>
    Public Sub SaveUndo_Actualizar()
        If Not isOpen("frmGrid1") Or grabar_deshacer = False Then Exit Sub
        LimpiarDeshacer()

        Dim campos As String = ""
        campos &= "<idx>" & idx & "</idx>"
        campos &= "<partida>" & idPartida & "</partida>"
        campos &= "<posicion>" & posicion & "</posicion>"

        campos &= "<anterior>"
        campos &= Me.GetDataInteger("tipo").ToString & "|"
        campos &= Me.GetDataString("descripcion") & "|"
        campos &= Me.GetDataDecimal("ud").ToString & "|"
        campos &= Me.GetDataDecimal("longitud").ToString & "|"
        campos &= Me.GetDataDecimal("anchura").ToString & "|"
        campos &= Me.GetDataDecimal("altura").ToString & "|"
        campos &= Me.GetDataDecimal("parcial").ToString & "|"
        campos &= Me.GetDataInteger("modificado").ToString & "|"
        campos &= Me.GetDataAdjuntos() & "|"
        campos &= "</anterior>"

        campos &= "<datos>"
        campos &= datos.tipo & "|"
        campos &= datos.descripcion & "|"
        campos &= datos.ud & "|"
        campos &= datos.longitud & "|"
        campos &= datos.anchura & "|"
        campos &= datos.altura & "|"
        campos &= datos.parcial & "|"
        campos &= datos.modificado & "|"
        campos &= datos.adjuntos & "|"
        campos &= "</datos>"

        Dim id As Long = pmt_padre.idx_deshacer
        Dim dahRow As DataRow
        dahRow = pmt_padre.dataset.Tables("CambiosDH").NewRow
        With dahRow
            .BeginEdit()
            .Item("idx") = id
            .Item("id") = numUndo
            .Item("tabla") = "LineasMedicion"
            .Item("operacion") = dhACTUALIZAR
            .Item("campos") = campos
            .Item("subId") = numDH_subId
            .EndEdit()
        End With
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dahRow)
        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' Captures the whole row plus partida and posicion, so a deleted measurement line can be
    ''' reinserted at its old position.
    ''' </summary>
    Public Sub SaveUndo_Eliminar()
        If Not isOpen("frmGrid1") Or grabar_deshacer = False Then Exit Sub
        LimpiarDeshacer()

        ' ELIMINAR campos FROM LineasMedicion WHERE idx=Y

        Dim campos As String = ""
        campos &= "<idx>" & idx & "</idx>"
        campos &= "<partida>" & idPartida & "</partida>"
        campos &= "<posicion>" & posicion & "</posicion>"

        campos &= "<datos>"
        campos &= Me.GetDataInteger("tipo").ToString & "|"
        campos &= Me.GetDataString("descripcion") & "|"
        campos &= Me.GetDataDecimal("ud").ToString & "|"
        campos &= Me.GetDataDecimal("longitud").ToString & "|"
        campos &= Me.GetDataDecimal("anchura").ToString & "|"
        campos &= Me.GetDataDecimal("altura").ToString & "|"
        campos &= Me.GetDataDecimal("parcial").ToString & "|"
        campos &= Me.GetDataInteger("modificado").ToString & "|"
        campos &= Me.GetDataAdjuntos() & "|"
        campos &= "</datos>"

        Dim id As Long = pmt_padre.idx_deshacer
        Dim dahRow As DataRow
        dahRow = pmt_padre.dataset.Tables("CambiosDH").NewRow
        With dahRow
            .BeginEdit()
            .Item("idx") = id
            .Item("tabla") = "LineasMedicion"
            .Item("id") = numUndo
            .Item("operacion") = dhELIMINAR
            .Item("subId") = numDH_subId
            .Item("campos") = campos
            .EndEdit()
        End With
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(dahRow)
        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' Holds the values SetDatos copies into the row; parcial is kept exactly as supplied.
    ''' </summary>
    Public Structure datosLineaM
        Dim descripcion As String
        Dim ud As Decimal
        Dim longitud As Decimal
        Dim anchura As Decimal
        Dim altura As Decimal
        Dim parcial As Decimal
        Dim tipo As Integer
        Dim modificado As Integer
        Dim adjuntos As String
    End Structure

End Class
