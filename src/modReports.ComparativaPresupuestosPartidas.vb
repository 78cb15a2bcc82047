' Writes one row into the PartidasCapitulos report table on informe_cnn for a single budget line,
' with quantity, price and amount columns side by side for up to three sources: pmt (A), pmtB (B)
' and, when rutaC is set, pmtC (C). Each procedure starts from the source where the line was
' found. The A procedure reads A and matches B and C through their Descomposiciones tables. The B
' procedure reads B, matches C and takes only A's price. The C procedure reads C and takes only
' the A and B prices. All three rely on module state set before they are called:
' indices_por_codigo, tipoA/tipoB/tipoC, rutaC, the three sources and an open informe_cnn.
Option Strict Off
Option Explicit On

Imports BrateTo.modVarTypes
Imports BrateTo.modTools
Imports System.Data.SqlClient
Imports System.Data.OleDb


Partial Module modReports

    ''' <summary>
    ''' Adds a line found under capitulo_hijo in source A. It then looks for the same line under the
    ''' same chapter in B and in C. A side where the chapter/line pair is missing gets zero price,
    ''' quantity and amount.
    ''' </summary>
    Private Sub AgregarPartidaListado_ComparativaPresupuestosA(ByRef partidaA As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal codigo As String, ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)
        Dim idCap As String
        Dim cantidadA As Decimal
        Dim cantidadB As Decimal
        Dim cantidadC As Decimal
        Dim precioA As Decimal
        Dim precioB As Decimal
        Dim precioC As Decimal
        Dim cmd As OleDbCommand
        Dim tmpcapPMTB As clsConcepto
        Dim tmpcapPMTC As clsConcepto
        Dim tmpcodPMTA As clsConcepto
        Dim tmpcodPMTB As clsConcepto
        Dim tmpcodPMTC As clsConcepto
        Dim pmtBid As Long 'capitulo PMT B
        Dim pmtBid2 As Long 'concepto PMT B
        Dim pmtCid As Long 'capitulo PMT C
        Dim pmtCid2 As Long 'concepto PMT C
        Dim textoCorto As String
        Dim imp_A_p As Decimal
        Dim imp_B_p As Decimal
        Dim imp_C_p As Decimal
        Dim partidaB As clsPartida 'partida PMT B
        Dim partidaC As clsPartida 'partida PMT C
        Dim sql_insert As String
        Dim tipoLote As String
        Dim unidades As String
        Dim sql_consulta As String

        ' In code mode the row key is capitulo_hijo, a dot and Format3N of sub_id. In position
        ' mode it is pos_cap_padre instead of the chapter code, with no source prefix.
        If indices_por_codigo Then
            idCap = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            idCap = pos_cap_padre.ToString() & "." & Format3N(sub_id.ToString)
        End If

        ' Reads codigo from A without an existence check, so the caller must pass a code that
        ' exists in pmt. Units, text and price A all come from this concept.
        tmpcodPMTA = pmt.Concepto(codigo) 'PMT actual
        unidades = tmpcodPMTA.GetDataUnidades()

        textoCorto = tmpcodPMTA.GetDataTextoCorto()
        ' Keeps at most the first 100 characters of the text. For example, a 130-character text is
        ' stored as its first 100.
        If textoCorto.Length > 100 Then textoCorto = textoCorto.Substring(0, 100)
        precioA = tmpcodPMTA.GetDataPrecio()
        tipoLote = tipoA
        ' tipoA picks which pair of partida columns is reported: real, tipo or cert. Any other
        ' value leaves quantity and amount A at their default of 0.
        Select Case tipoLote
            Case "REAL"
                cantidadA = partidaA.GetDataDecimal("cant_real")
                imp_A_p = partidaA.GetDataDecimal("imp_real")
            Case "TIPO"
                cantidadA = partidaA.GetDataDecimal("cant_tipo")
                imp_A_p = partidaA.GetDataDecimal("imp_tipo")
            Case "CERT"
                cantidadA = partidaA.GetDataDecimal("cant_cert")
                imp_A_p = partidaA.GetDataDecimal("imp_cert")
        End Select

        ' Uses And rather than AndAlso, so both existence checks run. Both the chapter and the
        ' line must exist in B before their idx values can be matched.
        If pmtB.ExisteConcepto(capitulo_hijo) And pmtB.ExisteConcepto(codigo) Then 'pregunta si existe el concepto padre en la base de datos
            tmpcapPMTB = pmtB.Concepto(capitulo_hijo)
            pmtBid = tmpcapPMTB.GetDataLong("idx")
            tmpcodPMTB = pmtB.Concepto(codigo)
            pmtBid2 = tmpcodPMTB.GetDataLong("idx")
            precioB = tmpcodPMTB.GetDataPrecio()
            ' The count is checked first because ExecuteScalar returns Nothing when no row
            ' matches, and the following .ToString would then fail. The ids are numbers taken from
            ' idx, so they are concatenated straight into the SQL.
            sql_consulta = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & pmtBid & " AND [hijo]=" & pmtBid2
            cmd = New OleDbCommand(sql_consulta, pmtB.cnn)
            If TLng(cmd.ExecuteScalar.ToString) > 0 Then
                ' When several Descomposiciones rows share the same padre/hijo pair, ExecuteScalar
                ' returns the idx of whichever row comes first, because the query has no ORDER BY.
                sql_consulta = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtBid & " AND [hijo]=" & pmtBid2
                cmd = New OleDbCommand(sql_consulta, pmtB.cnn)
                ' pmtBid is reused here. It held the chapter idx and now holds the
                ' Descomposiciones row idx, which is the key pmtB.Partida expects.
                pmtBid = TLng(cmd.ExecuteScalar.ToString) 'obtener la id de la partida de la PMTB

                partidaB = pmtB.Partida(pmtBid) 'datos de la partida PMT B 
                tipoLote = tipoB

                Select Case tipoLote
                    Case "REAL"
                        cantidadB = partidaB.GetDataDecimal("cant_real")
                        imp_B_p = partidaB.GetDataDecimal("imp_real")
                    Case "TIPO"
                        cantidadB = partidaB.GetDataDecimal("cant_tipo")
                        imp_B_p = partidaB.GetDataDecimal("imp_tipo")
                    Case "CERT"
                        cantidadB = partidaB.GetDataDecimal("cant_cert")
                        imp_B_p = partidaB.GetDataDecimal("imp_cert")
                End Select
            Else
                ' precioB was already read above, but it is reset here. B's price is only reported
                ' when the line actually hangs from this chapter in B.
                precioB = 0
                cantidadB = 0
                imp_B_p = 0
            End If
        Else
            precioB = 0
            cantidadB = 0
            imp_B_p = 0
        End If

        ' C is only consulted when a third source path is set. Otherwise the C columns keep their
        ' default of 0.
        If rutaC <> "" Then
            ' The same chapter/line matching as for B, against pmtC and tipoC.
            If pmtC.ExisteConcepto(capitulo_hijo) And pmtC.ExisteConcepto(codigo) Then 'pregunta si existe el concepto padre en la base de datos
                tmpcapPMTC = pmtC.Concepto(capitulo_hijo)
                pmtCid = tmpcapPMTC.GetDataLong("idx")
                tmpcodPMTC = pmtC.Concepto(codigo)
                pmtCid2 = tmpcodPMTC.GetDataLong("idx")
                precioC = tmpcodPMTC.GetDataPrecio()
                sql_consulta = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & pmtCid & " AND [hijo]=" & pmtCid2
                cmd = New OleDbCommand(sql_consulta, pmtC.cnn)
                If TLng(cmd.ExecuteScalar.ToString) > 0 Then
                    sql_consulta = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtCid & " AND [hijo]=" & pmtCid2
                    cmd = New OleDbCommand(sql_consulta, pmtC.cnn)
                    pmtCid = TLng(cmd.ExecuteScalar.ToString) 'obtener la id de la partida de la PMTC

                    partidaC = pmtC.Partida(pmtCid) 'datos de la partida PMT C 
                    tipoLote = tipoC

                    Select Case tipoLote
                        Case "REAL"
                            cantidadC = partidaC.GetDataDecimal("cant_real")
                            imp_C_p = partidaC.GetDataDecimal("imp_real")
                        Case "TIPO"
                            cantidadC = partidaC.GetDataDecimal("cant_tipo")
                            imp_C_p = partidaC.GetDataDecimal("imp_tipo")
                        Case "CERT"
                            cantidadC = partidaC.GetDataDecimal("cant_cert")
                            imp_C_p = partidaC.GetDataDecimal("imp_cert")
                    End Select
                Else
                    precioC = 0
                    cantidadC = 0
                    imp_C_p = 0
                End If
            Else
                precioC = 0
                cantidadC = 0
                imp_C_p = 0
            End If
        End If

        ' esCap is written as the literal False to mark the row as a line rather than a chapter.
        ' prof and id are numeric and concatenated into the SQL text; the other values go through
        ' parameters.
        sql_insert = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, cantidadA, cantidadB, cantidadC, precioA, precioB, precioC, importeA, importeB, importeC, esCap, ud, prof, id) VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, False, ?, " & prof & ", " & id & ")"
        cmd = New OleDbCommand(sql_insert, informe_cnn)
        ' OleDb binds ? placeholders by position, not by name. The AddWithValue calls must stay in
        ' the same order as the column list, and the @ names are only labels.
        cmd.Parameters.AddWithValue("@idCap", idCap)
        ' Concatenating with "" turns a Nothing string into an empty string, so the parameter
        ' never carries Nothing.
        cmd.Parameters.AddWithValue("@capitulo", capitulo_padre & "")
        cmd.Parameters.AddWithValue("@partida", codigo & "")
        cmd.Parameters.AddWithValue("@textocorto", textoCorto)
        ' Decimals are passed as strings formatted with the current culture, so 12.5 becomes
        ' "12,5" under a comma-decimal culture. Conversion to the column type is left to the
        ' provider.
        cmd.Parameters.AddWithValue("@cantidadA", CStr(cantidadA))
        cmd.Parameters.AddWithValue("@cantidadB", CStr(cantidadB))
        cmd.Parameters.AddWithValue("@cantidadC", CStr(cantidadC))
        cmd.Parameters.AddWithValue("@precioA", CStr(precioA))
        cmd.Parameters.AddWithValue("@precioB", CStr(precioB))
        cmd.Parameters.AddWithValue("@precioC", CStr(precioC))
        cmd.Parameters.AddWithValue("@importeA", CStr(imp_A_p))
        cmd.Parameters.AddWithValue("@importeB", CStr(imp_B_p))
        cmd.Parameters.AddWithValue("@importeC", CStr(imp_C_p))
        cmd.Parameters.AddWithValue("@ud", unidades & "")
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Adds a line found in source B. A contributes only its price when the code exists in pmt, and
    ''' A's quantity and amount are forced to 0. C is matched through the chapter decomposition
    ''' exactly as in the A procedure.
    ''' </summary>
    Private Sub AgregarPartidaListado_ComparativaPresupuestosB(ByRef partidaB As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal codigo As String, ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)
        Dim idCap As String
        Dim cantidadA As Decimal
        Dim cantidadB As Decimal
        Dim cantidadC As Decimal
        Dim precioA As Decimal
        Dim precioB As Decimal
        Dim precioC As Decimal
        Dim cmd As OleDbCommand
        Dim tmpcapPMTC As clsConcepto
        Dim tmpcodPMTA As clsConcepto
        Dim tmpcodPMTB As clsConcepto
        Dim tmpcodPMTC As clsConcepto
        Dim pmtCid As Long 'capitulo PMT C
        Dim pmtCid2 As Long 'concepto PMT C
        Dim textoCorto As String
        Dim imp_A_p As Decimal
        Dim imp_B_p As Decimal
        Dim imp_C_p As Decimal
        Dim partidaC As clsPartida 'partida PMT C
        Dim sql_insert As String
        Dim tipoLote As String
        Dim unidades As String
        Dim sql_consulta As String

        If indices_por_codigo Then
            idCap = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            ' In position mode the key gets a "B" prefix, for example "B" & 3 & "." followed by
            ' Format3N of sub_id. In code mode no prefix is added.
            idCap = "B" & pos_cap_padre.ToString() & "." & Format3N(sub_id.ToString)
        End If

        ' A is looked up by code only, with no chapter check. A missing code leaves precioA at 0.
        If pmt.ExisteConcepto(codigo) Then
            tmpcodPMTA = pmt.Concepto(codigo) 'PMT actual
            precioA = tmpcodPMTA.GetDataPrecio()
        End If

        ' A's quantity and amount are reported as zero for lines that come from B.
        cantidadA = 0
        imp_A_p = 0

        ' Reads codigo from B without an existence check, so the caller must pass a code present
        ' in pmtB. Units and text come from B here.
        tmpcodPMTB = pmtB.Concepto(codigo)
        unidades = tmpcodPMTB.GetDataUnidades()
        textoCorto = tmpcodPMTB.GetDataTextoCorto()
        If textoCorto.Length > 100 Then textoCorto = textoCorto.Substring(0, 100)
        precioB = tmpcodPMTB.GetDataPrecio()
        tipoLote = tipoB
        ' tipoB picks the real, tipo or cert columns of the B partida. Any other value leaves them
        ' at 0.
        Select Case tipoLote
            Case "REAL"
                cantidadB = partidaB.GetDataDecimal("cant_real")
                imp_B_p = partidaB.GetDataDecimal("imp_real")
            Case "TIPO"
                cantidadB = partidaB.GetDataDecimal("cant_tipo")
                imp_B_p = partidaB.GetDataDecimal("imp_tipo")
            Case "CERT"
                cantidadB = partidaB.GetDataDecimal("cant_cert")
                imp_B_p = partidaB.GetDataDecimal("imp_cert")
        End Select

        If rutaC <> "" Then
            ' Needs both chapter and line in C before their idx values can be matched in C's
            ' Descomposiciones.
            If pmtC.ExisteConcepto(capitulo_hijo) And pmtC.ExisteConcepto(codigo) Then 'pregunta si existe el concepto padre en la base de datos
                tmpcapPMTC = pmtC.Concepto(capitulo_hijo)
                pmtCid = tmpcapPMTC.GetDataLong("idx")
                tmpcodPMTC = pmtC.Concepto(codigo)
                pmtCid2 = tmpcodPMTC.GetDataLong("idx")
                precioC = tmpcodPMTC.GetDataPrecio()
                sql_consulta = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & pmtCid & " AND [hijo]=" & pmtCid2
                cmd = New OleDbCommand(sql_consulta, pmtC.cnn)
                ' The count guards the next ExecuteScalar against returning Nothing. pmtCid is
                ' then reused to hold the Descomposiciones row idx.
                If TLng(cmd.ExecuteScalar.ToString) > 0 Then
                    sql_consulta = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtCid & " AND [hijo]=" & pmtCid2
                    cmd = New OleDbCommand(sql_consulta, pmtC.cnn)
                    pmtCid = TLng(cmd.ExecuteScalar.ToString) 'obtener la id de la partida de la PMTC

                    partidaC = pmtC.Partida(pmtCid) 'datos de la partida PMT C 
                    tipoLote = tipoC

                    Select Case tipoLote
                        Case "REAL"
                            cantidadC = partidaC.GetDataDecimal("cant_real")
                            imp_C_p = partidaC.GetDataDecimal("imp_real")
                        Case "TIPO"
                            cantidadC = partidaC.GetDataDecimal("cant_tipo")
                            imp_C_p = partidaC.GetDataDecimal("imp_tipo")
                        Case "CERT"
                            cantidadC = partidaC.GetDataDecimal("cant_cert")
                            imp_C_p = partidaC.GetDataDecimal("imp_cert")
                    End Select
                Else
                    precioC = 0
                    cantidadC = 0
                    imp_C_p = 0
                End If
            Else
                precioC = 0
                cantidadC = 0
                imp_C_p = 0
            End If
        Else
            ' With no C path, the C columns are written as 0.
            precioC = 0
            cantidadC = 0
            imp_C_p = 0
        End If

        ' The same insert as in the A procedure. Parameter order must match the column list
        ' because OleDb binds by position.
        sql_insert = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, cantidadA, cantidadB, cantidadC, precioA, precioB, precioC, importeA, importeB, importeC, esCap, ud, prof, id) VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, False, ?, " & prof & ", " & id & ")"
        cmd = New OleDbCommand(sql_insert, informe_cnn)
        cmd.Parameters.AddWithValue("@idCap", idCap)
        cmd.Parameters.AddWithValue("@capitulo", capitulo_padre & "")
        cmd.Parameters.AddWithValue("@partida", codigo & "")
        cmd.Parameters.AddWithValue("@textocorto", textoCorto)
        cmd.Parameters.AddWithValue("@cantidadA", CStr(cantidadA))
        cmd.Parameters.AddWithValue("@cantidadB", CStr(cantidadB))
        cmd.Parameters.AddWithValue("@cantidadC", CStr(cantidadC))
        cmd.Parameters.AddWithValue("@precioA", CStr(precioA))
        cmd.Parameters.AddWithValue("@precioB", CStr(precioB))
        cmd.Parameters.AddWithValue("@precioC", CStr(precioC))
        cmd.Parameters.AddWithValue("@importeA", CStr(imp_A_p))
        cmd.Parameters.AddWithValue("@importeB", CStr(imp_B_p))
        cmd.Parameters.AddWithValue("@importeC", CStr(imp_C_p))
        cmd.Parameters.AddWithValue("@ud", unidades & "")
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Adds a line found in source C. Prices for A and B are looked up by code alone, without
    ''' matching the chapter, and their quantities and amounts are written as 0.
    ''' </summary>
    Private Sub AgregarPartidaListado_ComparativaPresupuestosC(ByRef partidaC As clsPartida, ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal codigo As String, ByVal pos_cap_padre As Long, ByVal sub_id As Integer, ByVal prof As Integer, ByVal id As Long)
        Dim idCap As String
        Dim cantidadA As Decimal
        Dim cantidadB As Decimal
        Dim cantidadC As Decimal
        Dim precioA As Decimal
        Dim precioB As Decimal
        Dim precioC As Decimal
        Dim cmd As OleDbCommand
        Dim tmpcapPMTB As clsConcepto
        Dim tmpcodPMTA As clsConcepto
        Dim tmpcodPMTC As clsConcepto
        Dim textoCorto As String
        Dim imp_A_p As Decimal
        Dim imp_B_p As Decimal
        Dim imp_C_p As Decimal
        Dim sql_insert As String
        Dim tipoLote As String
        Dim unidades As String

        If indices_por_codigo Then
            idCap = capitulo_hijo & "." & Format3N(sub_id.ToString)
        Else
            ' In position mode the key gets a "C" prefix, which keeps it apart from A keys and "B"
            ' keys built from the same position and sub_id.
            idCap = "C" & pos_cap_padre.ToString() & "." & Format3N(sub_id.ToString)
        End If

        If pmt.ExisteConcepto(codigo) Then
            tmpcodPMTA = pmt.Concepto(codigo) 'PMT actual
            precioA = tmpcodPMTA.GetDataPrecio()
        End If

        cantidadA = 0
        imp_A_p = 0
        ' Unlike the A procedure, the B price here comes from any concept with this code in pmtB,
        ' whether or not it hangs from the same chapter.
        If pmtB.ExisteConcepto(codigo) Then
            tmpcapPMTB = pmtB.Concepto(codigo) 'PMT B
            precioB = tmpcapPMTB.GetDataPrecio()
        End If

        cantidadB = 0
        imp_B_p = 0

        ' Reads codigo from C without an existence check, so the caller must pass a code present
        ' in pmtC. Units, text and price C come from it.
        tmpcodPMTC = pmtC.Concepto(codigo)
        unidades = tmpcodPMTC.GetDataUnidades()
        textoCorto = tmpcodPMTC.GetDataTextoCorto()
        If textoCorto.Length > 100 Then textoCorto = textoCorto.Substring(0, 100)
        precioC = tmpcodPMTC.GetDataPrecio()
        tipoLote = tipoC
        ' tipoC picks the real, tipo or cert columns of the C partida. Any other value leaves
        ' quantity and amount C at 0.
        Select Case tipoLote
            Case "REAL"
                cantidadC = partidaC.GetDataDecimal("cant_real")
                imp_C_p = partidaC.GetDataDecimal("imp_real")
            Case "TIPO"
                cantidadC = partidaC.GetDataDecimal("cant_tipo")
                imp_C_p = partidaC.GetDataDecimal("imp_tipo")
            Case "CERT"
                cantidadC = partidaC.GetDataDecimal("cant_cert")
                imp_C_p = partidaC.GetDataDecimal("imp_cert")
        End Select

        ' The same positional insert as the other two procedures. Any column added must be added
        ' to the list, the placeholders and the AddWithValue sequence in the same order.
        sql_insert = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, cantidadA, cantidadB, cantidadC, precioA, precioB, precioC, importeA, importeB, importeC, esCap, ud, prof, id) VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, False, ?, " & prof & ", " & id & ")"
        cmd = New OleDbCommand(sql_insert, informe_cnn)
        cmd.Parameters.AddWithValue("@idCap", idCap)
        cmd.Parameters.AddWithValue("@capitulo", capitulo_padre & "")
        cmd.Parameters.AddWithValue("@partida", codigo & "")
        cmd.Parameters.AddWithValue("@textocorto", textoCorto)
        cmd.Parameters.AddWithValue("@cantidadA", CStr(cantidadA))
        cmd.Parameters.AddWithValue("@cantidadB", CStr(cantidadB))
        cmd.Parameters.AddWithValue("@cantidadC", CStr(cantidadC))
        cmd.Parameters.AddWithValue("@precioA", CStr(precioA))
        cmd.Parameters.AddWithValue("@precioB", CStr(precioB))
        cmd.Parameters.AddWithValue("@precioC", CStr(precioC))
        cmd.Parameters.AddWithValue("@importeA", CStr(imp_A_p))
        cmd.Parameters.AddWithValue("@importeB", CStr(imp_B_p))
        cmd.Parameters.AddWithValue("@importeC", CStr(imp_C_p))
        cmd.Parameters.AddWithValue("@ud", unidades & "")
        cmd.ExecuteNonQuery()
    End Sub
End Module
