''' <summary>
''' Wraps one row of the LineasCertificacion table held in the parent clsPMTv8 dataset: it reads
''' typed values from the row, writes changes back and computes the line's partial amount. The
''' constructor finds or loads the row and caches its partida and posicion. Eliminar and the undo
''' records use these cached values even after the row has changed or been deleted. Every setter,
''' SetDatos and Eliminar first calls a SaveUndo_ method that appends a tagged record to the shared
''' CambiosDH table, so the snapshot always shows the row before it is altered. GetParcial either
''' evaluates a formula held in descripcion with the CERT context or multiplies the non-zero
''' dimensions.
''' </summary>
Public Class clsLineaC
    Private idx As Long

    Private idPartida As Long
    Private posicion As Integer

    Private pmt_padre As clsPMTv8

    Public datos As datosLineaC
    Public data_row As DataRow

    ''' <summary>
    ''' Looks the row up by key in the table already loaded; only on a miss does it load that single
    ''' row with FillDataSet and search again, throwing with the index in the message if it still
    ''' does not exist. Rows.Find requires the table to have a primary key.
    ''' </summary>
    Public Sub New(ByVal indice As Long, ByRef pmtPadre As clsPMTv8)
        idx = indice

        pmt_padre = pmtPadre

        data_row = pmt_padre.dataset.Tables("LineasCertificacion").Rows.Find(indice)

        If data_row Is Nothing Then
            pmt_padre.FillDataSet("LineasCertificacion", "SELECT * FROM LineasCertificacion WHERE [idx]=" & indice)
            data_row = pmt_padre.dataset.Tables("LineasCertificacion").Rows.Find(indice)
            If data_row Is Nothing Then
                Dim e As New Exception("clsLineaC.New: " & indice.ToString)
                Throw e
            End If
        End If

        ' Read once here; later edits to partida or posicion in the row do not update these
        ' copies, and Eliminar needs them after the row is deleted.
        idPartida = GetDataLong("partida")
        posicion = GetDataPosicion()
    End Sub

    ''' <summary>
    ''' A null field converts to empty text, so it maps to -1 here, while the integer and decimal
    ''' readers map it to 0; any other value is converted implicitly and throws if it is not
    ''' numeric.
    ''' </summary>
    Public Function GetDataLong(ByVal campo As String) As Long
        If data_row.Item(campo).ToString = "" Then
            Return -1
        Else
            Return data_row.Item(campo)
        End If
    End Function

    ''' <summary>
    ''' Behaves like GetDataInteger("posicion"): an empty position reads as 0.
    ''' </summary>
    Public Function GetDataPosicion() As Integer
        If data_row.Item("posicion").ToString = "" Then
            Return 0
        Else
            Return data_row.Item("posicion")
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
    ''' The undo record stores the new and old values as text; the old value goes through
    ''' GetDataDecimal, so a null field is logged as 0 rather than empty.
    ''' </summary>
    Public Sub SetDataDecimal(ByVal campo As String, ByVal valor As Decimal)
        SaveUndo_Modificar(campo, valor.ToString, GetDataDecimal(campo).ToString)

        data_row.Item(campo) = valor
    End Sub

    Public Sub SetDataInteger(ByVal campo As String, ByVal valor As Integer)
        SaveUndo_Modificar(campo, valor.ToString, GetDataInteger(campo).ToString)

        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' Unlike the numeric setters, the previous value is logged as raw text, so a null field is
    ''' logged as an empty string.
    ''' </summary>
    Public Sub SetDataString(ByVal campo As String, ByVal valor As String)
        SaveUndo_Modificar(campo, valor, data_row.Item(campo).ToString)

        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' Copies every member of datos into the row, so the caller must fill datos completely first.
    ''' The snapshot has to be taken before the writes because it reads the current row as the
    ''' previous state; BeginEdit and EndEdit group the nine assignments into one edit.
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

        ' Formula lines keep their expression in descripcion after a one-character prefix, so
        ' descripcion must hold at least one character or Substring throws. The keywords are
        ' tested in this order and each is cut by its exact length: after the prefix, 'DOBLE 3+4'
        ' leaves ' 3+4', and if that evaluates to 7 the result is 14. DE multiplies by the line's
        ' ud.
        If GetDataInteger("tipo") = ETipoLinea.Formula Then
            func = GetDataString("descripcion").Substring(1).TrimStart()

            If func.StartsWith("IGUAL") Then
                func = func.Substring(5)
                GetParcial = EvaluarExpresionAlgebraica(func, "CERT")
            ElseIf func.StartsWith("DOBLE") Then
                func = func.Substring(5)
                GetParcial = 2 * EvaluarExpresionAlgebraica(func, "CERT")
            ElseIf func.StartsWith("TRIPLE") Then
                func = func.Substring(6)
                GetParcial = 3 * EvaluarExpresionAlgebraica(func, "CERT")
            ElseIf func.StartsWith("A DEDUCIR") Then
                func = func.Substring(9)
                GetParcial = -1 * EvaluarExpresionAlgebraica(func, "CERT")
            ElseIf func.StartsWith("DE") Then
                func = func.Substring(2)
                ud = Me.GetDataDecimal("ud")
                GetParcial = ud * EvaluarExpresionAlgebraica(func, "CERT")
            Else
                ud = Me.GetDataDecimal("ud")
                longitud = Me.GetDataDecimal("longitud")
                anchura = Me.GetDataDecimal("anchura")
                altura = Me.GetDataDecimal("altura")

                ' Without a keyword, the letters a, b, c, d and p become ud, longitud, anchura,
                ' altura and PI, padded with spaces. Commas then become dots, so a comma decimal
                ' separator from ToString reads as a decimal point: with ud 2 and longitud 3,5,
                ' 'a*b' becomes ' 2 * 3.5 '.
                func = func.Replace("a", " " & ud.ToString & " ")
                func = func.Replace("b", " " & longitud.ToString & " ")
                func = func.Replace("c", " " & anchura.ToString & " ")
                func = func.Replace("d", " " & altura.ToString & " ")
                pi = modVarTypes.PI
                func = func.Replace("p", " " & pi.ToString & " ")
                func = func.Replace(",", ".")
                GetParcial = EvaluarExpresionAlgebraica(func, "CERT")
            End If

            ' The shared error_en_expresion flag is checked after evaluation; when it is set the
            ' line counts as 0, otherwise the value is rounded with RoundDec to decDS places.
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

            ' Zero dimensions are skipped rather than multiplied in, so an unused field does not
            ' zero the product: ud 2, longitud 0, anchura 3 and altura 0 give 6.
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
    ''' The snapshot is taken before Delete because a deleted row's values can no longer be read.
    ''' After the table is updated, the remaining lines of the same partida are renumbered from the
    ''' cached posicion.
    ''' </summary>
    Public Sub Eliminar()
        SaveUndo_Eliminar()

        data_row.Delete()

        pmt_padre.UpdateDataSet("LineasCertificacion")

        Dim partida As clsPartida = pmt_padre.Partida(idPartida)
        partida.LineasCertificacion().DecrementarPosiciones(posicion)
    End Sub

    ''' <summary>
    ''' Records a single-field change, and only when frmGrid1 is open and grabar_deshacer is true.
    ''' </summary>
    Public Sub SaveUndo_Modificar(ByVal campo As String, ByVal valor As String, ByVal anterior As String)
        If Not isOpen("frmGrid1") Or grabar_deshacer = False Then Exit Sub
        LimpiarDeshacer()

        ' MODIFICAR campos FROM LineasCertificacion WHERE idx=Y

        Dim campos As String = ""
        campos &= "<idx>" & idx & "</idx>"
        campos &= "<campo>" & campo & "</campo>"
        campos &= "<valor>" & valor & "</valor>"
        campos &= "<anterior>" & anterior & "</anterior>"

        ' Each record takes the next idx_deshacer and numDH_subId and shares the current numUndo.
        ' Both counters rise only after the row is added, so with idx_deshacer 10 and numDH_subId
        ' 0, two setter calls in a row give records 10/0 and 11/1.
        Dim id As Long = pmt_padre.idx_deshacer
        Dim dahRow As DataRow
        dahRow = pmt_padre.dataset.Tables("CambiosDH").NewRow
        With dahRow
            .BeginEdit()
            .Item("idx") = id
            .Item("id") = numUndo
            .Item("tabla") = "LineasCertificacion"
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
    ''' Stores the current row as anterior and the pending datos as pipe-separated lists with a
    ''' trailing pipe. Both use the order tipo, descripcion, ud, longitud, anchura, altura, parcial,
    ''' modificado, adjuntos, which differs from the order SetDatos writes, and anything that reads
    ''' these records must split them in this order.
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
            .Item("tabla") = "LineasCertificacion"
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
    ''' Saves the whole row under datos in the same field order as SaveUndo_Actualizar, together
    ''' with the cached partida and posicion, so the line can be rebuilt in its place.
    ''' </summary>
    Public Sub SaveUndo_Eliminar()
        If Not isOpen("frmGrid1") Or grabar_deshacer = False Then Exit Sub
        LimpiarDeshacer()

        ' ELIMINAR campos FROM LineasCertificacion WHERE idx=Y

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
            .Item("tabla") = "LineasCertificacion"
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
    ''' Staging values for SetDatos; parcial is written as given and is not recomputed with
    ''' GetParcial.
    ''' </summary>
    Public Structure datosLineaC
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
