' Exports the open project held in pmt as a FIEBDC-3 (BC3) text file, and can also write one
' partial BC3 or HTML file per decomposed concept. GenerarBC3 opens the module-level fs and sw and
' writes the header through GenerarCabeceraBC3. It then calls GenerarConceptoBC3 for every
' concept, which calls GenerarDescomposicionBC3, and for projects it calls
' GenerarLineasMedicionBC3 or GenerarLineasCertificacionBC3 for every Descomposiciones row. Each
' writer builds one record in a shared registro field and writes it to sw, so sw must already be
' open when any of them is called. GenerarArchivosBC3 and GenerarArchivosHTML reuse the same fs
' and sw fields and open and close one file per concept.
Imports System.Text
Imports System.IO

Module modBC3_Export

    'ARCHIVO: modBC3_Export.vb
    'FUNCIÓN: Proporciona los procedimientos para generar una base de precios o una medición en el formato estándar FIEBDC-3/2016.

    'PROCEDIMIENTOS PÚBLICOS:

    'GenerarBC3(): Exporta la base de precios en formato FIEBDC-3/2016 (BC3)
    'GenerarCabeceraBC3(): Genera el bloque de cabecera del archivo FIEBDC-3/2016
    'GenerarConceptoBC3(): Genera el bloque de registros para un concepto dado (CDD + Descomposicion + Texto + Adjuntos)
    'GenerarDescomposicionBC3(): Genera el bloque Descomposicion (~D) de un concepto dado
    'GenerarLineasMedicionBC3(): Genera el bloque Mediciones (~M) de una partida dada
    'GenerarDocumentosAdjuntosBC3(): Genera el bloque de documentos gráficos adjuntos (~G)
    'GenerarArchivosBC3(): Genera archivos BC3 parciales con las descomposiciones de los conceptos
    'GenerarArchivosHTML(): Genera archivos HTML parciales con las descomposiciones de los conceptos 

    Private registroV, registroK, registroC, registroD, registroT, registroM As String
    ''' <summary>
    ''' Shared output stream. Every Generar*BC3 writer writes through sw, which wraps fs, so
    ''' whichever routine opens them must keep them open until its last writer returns and must then
    ''' close them itself.
    ''' </summary>
    Private fs As FileStream
    Private sw As StreamWriter

    ''' <summary>
    ''' modo selects which quantities and totals are exported: "REAL", "TIPO" or "CERT". Any Exit
    ''' Sub inside the outer Try still runs the Finally block, which closes the streams, reactivates
    ''' the environment and restores grabar_deshacer.
    ''' </summary>
    Public Sub GenerarBC3(ByVal modo As String)
        Dim ruta, destino As String
        Dim cmd As OleDb.OleDbCommand
        Dim dv As DataView
        Dim docs_adjuntos As Boolean
        Dim idx As Long
        Dim conta, porc_avance As Integer
        Dim a, sql As String
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim num_conceptos As Integer

        Try
            ' Attachments are exported only when all of these hold: not the student version, the
            ' project is not a price base (or a super user is running), the attachments folder
            ' exists, at least one attachment row has an empty url, and the user answers Yes.
            docs_adjuntos = False
            ' añadido 7-1-06

            Call modKernel.UpdateDataSetPMT()

            If Not version_estudiantes Then
                If Not pmt.esBasePrecios Or version_super_usuario Then
                    If ExisteCarpeta(pmt.rutaAdjuntos) Then
                        'Comprobamos si hay documentos adjuntos
                        sql = "SELECT COUNT(*) AS total FROM Adjuntos WHERE ([url]='')"
                        cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
                        If CInt(cmd.ExecuteScalar) > 0 Then
                            If MessageBox.Show("¿Desea exportar los archivos adjuntos?", "NORNEDOR",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                docs_adjuntos = True
                            End If
                        End If
                    End If
                End If
            End If
            ' añadido 7-1-06

            If docs_adjuntos Then
                ' When attachments are exported, the .bc3 is written into a sibling folder named
                ' after the attachments folder plus "_bc3", which is also where
                ' GenerarDocumentosAdjuntosBC3 copies the files. A folder named adj therefore
                ' gives adj_bc3, and the file names listed in ~G and ~F records sit next to the
                ' .bc3.
                ruta = pmt.rutaAdjuntos + "_bc3"
                CrearCarpeta(ruta)
                ' A certification export gets the extra ".(Certificación)" part in its name, so it
                ' does not overwrite the plain export of the same project.
                If modo = "CERT" Then
                    destino = ruta + "\" + pmt.titulo + ".(Certificación).bc3"
                Else
                    destino = ruta + "\" + pmt.titulo + ".bc3"
                End If
            Else
                ruta = pmt.rutaDirectorio
                If modo = "CERT" Then
                    destino = ruta + "\" + pmt.titulo + ".(Certificación).bc3"
                Else
                    destino = ruta + "\" + pmt.titulo + ".bc3"
                End If
            End If

            ' Answering No leaves before any file is created or emptied.
            If ExisteArchivo(destino) Then
                If MessageBox.Show("El archivo " + destino + " ya existe." + vbCrLf + "¿Desea sobreescribirlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            End If

            Try
                ' FileMode.Create empties any existing file. The stream is then reopened for
                ' writing. Code page 1252 is the Windows ANSI code page, matching the ANSI
                ' charset declared in ~V.
                fs = New FileStream(destino, FileMode.Create, FileAccess.Write)
                fs.Close()
                fs = New FileStream(destino, FileMode.Open, FileAccess.Write)
                sw = New StreamWriter(fs, Encoding.GetEncoding(1252))
            Catch ex As Exception
                MessageBox.Show("Error al crear el archivo destino ( " + ex.Message + " )", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' grabar_deshacer stays False for the whole export and is set back to True in Finally.
            grabar_deshacer = False
            DesactivarEntorno()

            frmMain.Cursor = Cursors.WaitCursor
            If isOpen("frmGrid1") Then frmGrid1.SubirNivel()
            ' Must run after sw is open and before any concept record. It writes ~V, ~K, the root
            ' ~C record RAIZ## and the root ~D record, so these come first in the file.
            Call GenerarCabeceraBC3(modo)

            Dim sql2 As String
            Dim da2 As OleDb.OleDbDataAdapter
            ds = New DataSet

            ' Ordering by codigo makes the concept records appear in code order in the file.
            sql = "SELECT idx, codigo FROM Conceptos ORDER BY codigo"
            da = New OleDb.OleDbDataAdapter(sql, pmt.cnn)
            da.Fill(ds, "Conceptos")
            dv = New DataView(ds.Tables("Conceptos"))
            num_conceptos = dv.Count
            frmMain.IniciarBarraProgreso(num_conceptos)

            For conta = 0 To num_conceptos - 1
                idx = dv.Item(conta).Item("idx")
                ' The division yields a fractional value that is stored into an Integer. With 3
                ' concepts and conta = 1, 100 / 3 = 33.33, shown as 33 %.
                porc_avance = (100 * conta) / num_conceptos
                frmMain.AsignarPorcentajeProgreso(conta)
                frmMain.txtInfo.Text = "Registros CDTGF  (" + CStr(porc_avance) + " %) " + dv.Item(conta).Item("codigo").ToString
                ' Writes ~C, ~D and ~T for this concept. The attachment records (~G and ~F) for
                ' the same concept follow directly after.
                GenerarConceptoBC3(idx, modo)
                If docs_adjuntos Then GenerarDocumentosAdjuntosBC3(idx, ruta)
                ' Lets the form repaint the progress bar and info text during long exports.
                My.Application.DoEvents()
            Next conta

            ' A price base has no measurements, so the export ends after the concept records. The
            ' Exit Sub still runs the Finally block, which closes the file.
            If pmt.esBasePrecios Then
                frmMain.DesactivarBarraProgreso()
                frmMain.Cursor = Cursors.Default
                MessageBox.Show("Se generó correctamente la base de precios en formato BC3 (FIEBDC-3/2012) en la ruta: " + vbCrLf _
                                + vbCrLf + destino, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Second pass: each Descomposiciones row is passed as a partida id. The measurement
            ' and certification writers return without writing when that partida has no lines.
            sql2 = "SELECT idx FROM Descomposiciones"
            da2 = New OleDb.OleDbDataAdapter(sql2, pmt.cnn)
            da2.Fill(ds, "Descomposiciones")
            dv = New DataView(ds.Tables("Descomposiciones"))
            num_conceptos = dv.Count
            frmMain.IniciarBarraProgreso(num_conceptos)

            For conta = 0 To num_conceptos - 1
                idx = dv.Item(conta).Item("idx")
                porc_avance = (100 * conta) / num_conceptos
                frmMain.AsignarPorcentajeProgreso(conta)

                ' There is no "TIPO" case, so in that mode this loop only advances the progress
                ' bar and the file gets no ~M records.
                Select Case modo
                    Case "REAL"
                        frmMain.txtInfo.Text = "Lineas de medición (" + CStr(porc_avance) + " %)"
                        GenerarLineasMedicionBC3(idx)

                    Case "CERT"
                        frmMain.txtInfo.Text = "Lineas de certificación  (" + CStr(porc_avance) + " %)"
                        GenerarLineasCertificacionBC3(idx)
                End Select

                My.Application.DoEvents()
            Next conta

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            If Not generando_auto_online Then
                MessageBox.Show("Generación correcta. " & vbCrLf & "Formato: FIEBDC-3/2012" & vbCrLf & "Ruta: " & destino, "Exportación a BC3", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Any error while writing ends the export with a generic message. Whatever was already
            ' written stays in the file, because Finally still closes it.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("No se ha podido completar la operación. Consulte al servicio técnico.")
        Finally
            ' sw is closed before fs so that its buffered text is flushed into the file.
            If sw IsNot Nothing Then sw.Close()
            If fs IsNot Nothing Then fs.Close()
            ActivarEntorno()
            If Not generando_auto_online Then frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
            grabar_deshacer = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes the header of the BC3 file through the open sw: the ~V record, the ~K record and the
    ''' root ~C record, then the root ~D record through GenerarDescomposicionBC3(0, modo).
    ''' </summary>
    Sub GenerarCabeceraBC3(ByVal modo As String)

        Dim fecha, dia, a, b, c, d, e, f, unidad As String
        Dim total As Decimal

        ' f is the day and month zero-padded to two digits, followed by the four-digit year. Day 7
        ' of month 1 gives "07", then "01", then the year.
        dia = Now.Day.ToString("00")
        a = Now.Month.ToString("00")
        f = dia + a + CStr(Now.Year)

        ' V
        registroV = "~V|DALRODEX S.A.|" + "FIEBDC-3/2016\" + f + "|" + VER_NORNEDOR + "|\|ANSI||"

        ' The third field group is "1" for a price base, "2" for a plain project, and for a
        ' certification "3" plus num_cert and the date f.
        If pmt.esBasePrecios Then
            registroV = registroV + "1|||"
        Else
            If modo = "CERT" Then
                registroV = registroV + "3|" + CStr(num_cert) + "|" + f + "|"
            Else
                registroV = registroV + "2|||"
            End If
        End If
        ' K
        b = pmt.GetOtrosDatos("CI", "0").Replace(",", ".").Replace("0.00", "0")
        c = pmt.GetOtrosDatos("GG", "0").Replace(",", ".").Replace("0.00", "0")
        d = pmt.GetOtrosDatos("BI", "0").Replace(",", ".").Replace("0.00", "0")
        ' The BAJA value from TDec is negated before writing, so a BAJA of 5 is written as -5.
        unidad = CStr(-1D * TDec(pmt.GetOtrosDatos("BAJA", "0"))).Replace(",", ".")
        e = pmt.GetOtrosDatos("IVA", "0").Replace(",", ".").Replace("0.00", "0")

        ' Both branches write the same decimal settings. When decDRS is 3, the fourth slot of the
        ' first group and the fifth slot of the third group carry a literal 4; otherwise decDRS
        ' itself is written in those slots.
        If decDRS = 3 Then
            registroK = "~K|" + CStr(decDN) + "\" + CStr(decDD) + "\" + CStr(decDS) + "\4\" + CStr(decDI) + "\" + CStr(decDUO) + "\" + CStr(decDC) + "\" + CStr(decDC) + "\EUR\|" + b + "\" + c + "\" + d + "\" + unidad + "\" + e + "|3\" + CStr(decDC) + "\\" + CStr(decDFS) + "\4\\" + CStr(decDUO) + "\" + CStr(decDI) + "\" + CStr(decDES) + "\" + CStr(decDN) + "\" + CStr(decDD) + "\" + CStr(decDS) + "\" + CStr(decDSP) + "\" + CStr(decDEC) + "\EUR\||"
        Else
            registroK = "~K|" + CStr(decDN) + "\" + CStr(decDD) + "\" + CStr(decDS) + "\" + CStr(decDRS) + "\" + CStr(decDI) + "\" + CStr(decDUO) + "\" + CStr(decDC) + "\" + CStr(decDC) + "\EUR\|" + b + "\" + c + "\" + d + "\" + unidad + "\" + e + "|3\" + CStr(decDC) + "\\" + CStr(decDFS) + "\" + CStr(decDRS) + "\\" + CStr(decDUO) + "\" + CStr(decDI) + "\" + CStr(decDES) + "\" + CStr(decDN) + "\" + CStr(decDD) + "\" + CStr(decDS) + "\" + CStr(decDSP) + "\" + CStr(decDEC) + "\EUR\||"
        End If

        ' LOS REGISTROS "C" y "D" ABORDAN LA DESCOMPOSICIÓN
        ' El resumen del precio obtenido con la tabla CTD debe coincidir con el de resumen de obra obtenido en NORNEDOR

        Select Case modo
            Case "REAL"
                total = pmt.totalReal
            Case "TIPO"
                total = pmt.totalTipo
            Case "CERT"
                total = pmt.totalCertificado
        End Select

        ' The root concept uses the fixed code RAIZ## with the project title as its summary. Its
        ' ~D record, written next, lists the top-level children.
        registroC = "~C|RAIZ##||" & pmt.titulo & "|" + CStr(total).Replace(",", ".") + "\|" + f + "\|0|"

        sw.WriteLine(registroV)
        sw.WriteLine(registroK)
        sw.WriteLine(registroC)

        ' Concept 0 is the root, so this call writes ~D|RAIZ##| with the top-level children. If
        ' the root has no children, nothing is written.
        Call GenerarDescomposicionBC3(0, modo)

    End Sub

    ''' <summary>
    ''' Writes the ~C record for one concept, then its ~D record through GenerarDescomposicionBC3,
    ''' then its ~T record when a long text exists. All three use the same adjusted code, so
    ''' references between them match.
    ''' </summary>
    Public Sub GenerarConceptoBC3(ByVal idx As Long, ByVal modo As String)

        Dim tipo, codigo, tipoBC3 As String
        Dim c As clsConcepto
        Dim d As clsDescomposicion
        Dim resumen As Decimal
        Dim fecha, unidad, texto_corto, texto_largo As String

        c = pmt.Concepto(idx)
        tipo = c.GetDataTipo

        ' The BC3 type is the first of the digits 1 to 5 found in the type string, tested in
        ' ascending order. A string containing both "3" and "2" yields "2"; a string with none of
        ' them yields "0".
        If tipo.Contains("1") Then
            tipoBC3 = "1"
        ElseIf tipo.Contains("2") Then
            tipoBC3 = "2"
        ElseIf tipo.Contains("3") Then
            tipoBC3 = "3"
        ElseIf tipo.Contains("4") Then
            tipoBC3 = "4"
        ElseIf tipo.Contains("5") Then
            tipoBC3 = "5"
        Else
            tipoBC3 = "0"
        End If

        codigo = c.GetDataCodigo
        unidad = c.GetDataUnidades

        texto_corto = c.GetDataTextoCorto
        texto_largo = c.GetDataTextoLargo
        fecha = ""

        ' A code containing "@" has each "@" replaced by "_" and gets "#" appended, and its price
        ' is forced to 0. Code A@1 becomes A_1#.
        If codigo.Contains("@") Then
            ' Un concepto caido sólo puede ser un partida. No lleva descomposición. 
            ' No queremos que el precio del registro CDD haga referencia a un precio no válido
            codigo = codigo.Replace("@", "_") + "#"
            resumen = 0
        ElseIf c.esCapitulo Then
            d = c.Descomposicion
            Select Case modo
                Case "TIPO"
                    resumen = d.GetSumaTipo
                Case "REAL"
                    resumen = d.GetSumaReal
                Case "CERT"
                    resumen = d.GetSumaCertificado
            End Select
            If Not codigo.Contains("#") Then
                codigo = codigo + "#"
            End If
        ElseIf c.esPorcentaje Then
            ' A percentage concept is exported scaled by 100. A stored 0.05 is written as 5.00.
            resumen = c.GetDataPrecio * 100   ' Los conceptos PORCENTAJE sólo admiten descomposición en proyecto
        Else
            resumen = c.GetDataPrecio
        End If

        ' Layout is code|unit|short text|price||type|. Decimal.ToString follows the current
        ' culture, so a comma separator is replaced by a point: 12,5 is written as 12.5.
        registroC = "~C|" + codigo + "|" + unidad + "|" + texto_corto + "|" + resumen.ToString.Replace(",", ".") + "||" + tipoBC3 + "|"

        sw.WriteLine(registroC)

        Call GenerarDescomposicionBC3(idx, modo)

        ' REGISTROS ~T (TEXTOS). Descripción completa del concepto

        If Not texto_largo = "" Then
            registroT = "~T|" + codigo + "|" + texto_largo + "|"
            sw.WriteLine(registroT)
        End If

    End Sub

    ''' <summary>
    ''' Writes one ~D record listing every child of id_padre as code\factor\rendimiento\. It writes
    ''' nothing when there are no children. It is called with 0 for the root from GenerarCabeceraBC3
    ''' and for each concept from GenerarConceptoBC3.
    ''' </summary>
    Public Sub GenerarDescomposicionBC3(ByVal id_padre As Long, ByVal modo As String)

        Dim cmd As OleDb.OleDbCommand
        Dim c, c3 As clsConcepto
        Dim d As clsDescomposicion
        Dim codigo, codigo_hijo As String
        Dim id_hijo As Long
        Dim p As clsPartida
        Dim cantidad, rendimiento As Decimal
        Dim conta As Integer

        c = pmt.Concepto(id_padre)
        d = c.Descomposicion()
        If d.numeroHijos = 0 Then Exit Sub
        ' The parent code follows the same rules as in GenerarConceptoBC3 for chapters ("#"
        ' appended once), and id 0 maps to RAIZ##, so the ~D record points at an existing ~C
        ' record.
        If id_padre = 0 Then
            codigo = "RAIZ##"
        Else
            codigo = c.GetDataCodigo.Replace("@", "_")
            If c.esCapitulo Then
                If Not codigo.Contains("#") Then codigo = codigo + "#"
            End If
        End If

        registroD = "~D|" & codigo & "|"

        For conta = 0 To d.data_view.Count - 1
            id_hijo = d.data_view(conta).Item("hijo")
            c3 = pmt.Concepto(id_hijo)
            codigo_hijo = c3.GetDataCodigo
            ' Child codes get the same "@" and "#" adjustments that GenerarConceptoBC3 applies, so
            ' each entry matches the child's own ~C code.
            If codigo_hijo.Contains("@") Then
                codigo_hijo = codigo_hijo.Replace("@", "_") + "#"
            ElseIf c3.esCapitulo AndAlso Not codigo_hijo.Contains("#") Then
                codigo_hijo = codigo_hijo + "#"
            End If
            ' The decomposition row's idx is the partida that links parent and child. It supplies
            ' both the factor and the measured quantities.
            p = pmt.Partida(d.data_view(conta).Item("idx"))
            cantidad = p.GetDataDecimal("factor")
            ' A stored factor of 0 is written as 1.
            If cantidad = 0 Then cantidad = 1
            ' Rendimiento depends on the kind of concept. A percentage child gets its own unscaled
            ' price. A chapter child gets 0 in a price base and 1 otherwise. A child of a chapter
            ' gets the measured quantity for modo. Anything else gets cant_real.
            If c3.esPorcentaje Then
                rendimiento = c3.GetDataPrecio
            ElseIf c3.esCapitulo Then
                If pmt.esBasePrecios Then
                    rendimiento = 0
                Else
                    rendimiento = 1
                End If
            ElseIf c.esCapitulo Then
                Select Case modo
                    Case "REAL"
                        rendimiento = p.GetDataDecimal("cant_real")
                    Case "TIPO"
                        rendimiento = p.GetDataDecimal("cant_tipo")
                    Case "CERT"
                        rendimiento = p.GetDataDecimal("cant_cert")
                End Select
            Else
                rendimiento = p.GetDataDecimal("cant_real")
            End If
            ' A child MO01 with factor 0 and cant_real 2,5 adds "MO01\1\2.5\" to the record.
            registroD = registroD & _
            codigo_hijo & "\" & _
            cantidad.ToString.Replace(",", ".") & "\" & _
            rendimiento.ToString.Replace(",", ".") & "\"
            My.Application.DoEvents()
        Next
        registroD = registroD & "|"

        ' Once registroD is built, the Conceptos and Descomposiciones tables of pmt.dataset are
        ' emptied, after each ~D record.
        pmt.dataset.Tables("Conceptos").Clear()
        pmt.dataset.Tables("Descomposiciones").Clear()

        sw.WriteLine(registroD)

    End Sub

    ''' <summary>
    ''' Writes one ~M record for a partida: "~M|parent\child|position|total|", then one six-field
    ''' group per measurement line, closed by "||". It writes nothing when the partida has no lines.
    ''' </summary>
    Public Sub GenerarLineasMedicionBC3(ByVal id_partida As Long)

        Dim c, c2 As clsConcepto
        Dim lm As clsLineaM
        Dim lineas As clsLineasMedicion
        Dim p As clsPartida
        Dim id_concepto, id_hijo, id_linea As Long
        Dim texto_concepto, codigo, codigo2, pos_partida As String
        Dim tipo As Integer
        Dim dimx, dimy, dimz, dimw, posicion, parcial, total, a, b As Decimal
        Dim conta, conta2, tipo_conc As Integer
        Dim total_tipo As Decimal
        Dim expresion, formula, tipo_concepto_bc3 As String
        Dim esParentesis As Boolean
        Dim cant_real, long_real, ancho_real, alto_real As String

        p = pmt.Partida(id_partida)
        lineas = p.LineasMedicion
        If lineas.numeroLineas = 0 Then Exit Sub
        id_concepto = p.GetDataLong("padre")
        id_hijo = p.GetDataLong("hijo")
        c = pmt.Concepto(id_concepto)
        c2 = pmt.Concepto(id_hijo)
        codigo = c.GetDataCodigo
        codigo2 = c2.GetDataCodigo
        pos_partida = p.GetDataPosicion
        total = lineas.GetSuma
        registroM = "~M|" + codigo + "\" + codigo2 + "|" + pos_partida + "|" + total.ToString.Replace(",", ".") + "|"
        ' posicion counts the group slots already written. Gaps in the stored line positions are
        ' filled with empty groups of six separators, so each line lands in the slot of its
        ' posicion. A first line stored at position 3 is preceded by two empty groups.
        posicion = 1
        For conta = 0 To lineas.numeroLineas - 1
            id_linea = lineas.data_view(conta).Item("idx")
            lm = pmt.LineaM(id_linea)
            While posicion < lm.GetDataInteger("posicion")
                registroM = registroM + "\\\\\\"
                posicion = posicion + 1
            End While
            tipo_conc = lm.GetDataInteger("tipo")

            texto_concepto = lm.GetDataString("descripcion")
            dimx = lm.GetDataDecimal("ud")
            dimy = lm.GetDataDecimal("longitud")
            dimz = lm.GetDataDecimal("anchura")
            dimw = lm.GetDataDecimal("altura")

            ' For a formula line, the first character of the description is dropped. Text
            ' containing "<" is handled as a keyword or letter formula and exported as a normal
            ' line. Other text is written as a parenthesis expression with points as decimals.
            If tipo_conc = ETipoLinea.Formula Then
                expresion = texto_concepto.Substring(1)
                If expresion.Contains("<") Then
                    esParentesis = False
                    formula = expresion.TrimStart
                    tipo_conc = ETipoLinea.Normal   ' no hay que tener en cuenta ni coeficientes negativos ni la palabra a deducir
                    ' A leading IGUAL, DOBLE, TRIPLE, A DEDUCIR or DE keyword leaves the four
                    ' stored dimensions as they are.
                    If formula.StartsWith("IGUAL") Then
                        formula = formula.Substring(5)
                    ElseIf formula.StartsWith("DOBLE") Then
                        formula = formula.Substring(6)
                    ElseIf formula.StartsWith("TRIPLE") Then
                        formula = formula.Substring(6)
                    ElseIf formula.StartsWith("A DEDUCIR") Then
                        formula = formula.Substring(9)
                    ElseIf formula.StartsWith("DE") Then
                        formula = formula.Substring(2)
                    Else
                        ' The letters a, b, c and d are replaced by the four dimensions and p by
                        ' pi, then the result is evaluated and stored as the only dimension. With
                        ' ud 2 and longitud 3, "a*b" becomes " 2 * 3 " and evaluates to 6, which
                        ' is exported as longitud with ud left blank.
                        formula = formula.Replace("a", " " + dimx.ToString + " ")
                        formula = formula.Replace("b", " " + dimy.ToString + " ")
                        formula = formula.Replace("c", " " + dimz.ToString + " ")
                        formula = formula.Replace("d", " " + dimw.ToString + " ")
                        formula = formula.Replace("p", " " + (3.1415926).ToString + " ")
                        formula = formula.Replace(",", ".")
                        dimx = 0
                        dimy = RoundDec(EvaluarExpresionAlgebraica(formula, "REAL"), decDD)
                        dimz = 0
                        dimw = 0
                    End If
                Else
                    expresion = expresion.Replace(",", ".")
                    esParentesis = True
                End If
            Else
                esParentesis = False
                expresion = texto_concepto
            End If

            ' A zero dimension is exported as an empty field, not as 0.
            If dimx = 0 Then
                cant_real = ""
            Else
                cant_real = dimx.ToString.Replace(",", ".")
            End If

            If dimy = 0 Then
                long_real = ""
            Else
                long_real = dimy.ToString.Replace(",", ".")
            End If

            If dimz = 0 Then
                ancho_real = ""
            Else
                ancho_real = dimz.ToString.Replace(",", ".")
            End If

            If dimw = 0 Then
                alto_real = ""
            Else
                alto_real = dimw.ToString.Replace(",", ".")
            End If

            ' For lines that are not parenthesis expressions, an empty quantity is set to 1
            ' whenever any of length, width or height is present. In the 6-length example above,
            ' the quantity becomes "1".
            If Not esParentesis Then
                If cant_real = "" Then
                    ' si hay longitud, anchura o altura ponemos la cantidad a 1
                    If long_real <> "" Or ancho_real <> "" Or alto_real <> "" Then
                        cant_real = "1"
                    End If
                End If
            End If

            ' The type field is "3" only for formula lines whose text has no "<"; every other line
            ' leaves it empty.
            If tipo_conc = ETipoLinea.Formula Then
                tipo_concepto_bc3 = "3"
            Else
                tipo_concepto_bc3 = ""
            End If
            registroM = registroM + tipo_concepto_bc3 + "\" + expresion + "\" + cant_real + "\" + long_real + "\" + ancho_real + "\" + alto_real + "\"
            posicion = posicion + 1
        Next conta

        ' "||" closes the record after the last line group.
        registroM = registroM + "||"
        sw.WriteLine(registroM)

    End Sub

    ''' <summary>
    ''' Writes the certification ~M record for a partida in the same layout as
    ''' GenerarLineasMedicionBC3, but reads the partida's certification lines and evaluates letter
    ''' formulas in "CERT" mode.
    ''' </summary>
    Public Sub GenerarLineasCertificacionBC3(ByVal id_partida As Long)

        Dim c, c2 As clsConcepto
        Dim lc As clsLineaC

        Dim cc As clsLineasCertificacion

        Dim p As clsPartida
        Dim id_concepto, id_hijo, id_linea As Long
        Dim texto_concepto, codigo, codigo2, pos_partida As String
        Dim tipo As Integer
        Dim dimx, dimy, dimz, dimw, posicion, parcial, total, a, b As Decimal
        Dim conta, conta2, tipo_conc As Integer
        Dim total_tipo As Decimal
        Dim expresion, formula, tipo_concepto_bc3 As String
        Dim esParentesis As Boolean
        Dim cant_real, long_real, ancho_real, alto_real As String

        p = pmt.Partida(id_partida)
        cc = p.LineasCertificacion
        If cc.numeroLineas = 0 Then Exit Sub
        id_concepto = p.GetDataLong("padre")
        id_hijo = p.GetDataLong("hijo")
        c = pmt.Concepto(id_concepto)
        c2 = pmt.Concepto(id_hijo)
        codigo = c.GetDataCodigo
        codigo2 = c2.GetDataCodigo
        pos_partida = p.GetDataPosicion
        total = cc.GetSuma

        'registro m del bc3 certificación
        registroM = "~M|" + codigo + "\" + codigo2 + "|" + pos_partida + "|" + total.ToString.Replace(",", ".") + "|"
        posicion = 1
        For conta = 0 To cc.numeroLineas - 1
            id_linea = cc.data_view(conta).Item("idx")
            lc = pmt.LineaC(id_linea)
            ' Unlike the measurement writer, each padding group for a skipped position starts with
            ' 0 in its first field.
            While posicion < lc.GetDataPosicion
                registroM = registroM + "0\\\\\\"
                posicion = posicion + 1
            End While
            tipo_conc = lc.GetDataInteger("tipo")

            texto_concepto = lc.GetDataString("descripcion")
            dimx = lc.GetDataDecimal("ud")
            dimy = lc.GetDataDecimal("longitud")
            dimz = lc.GetDataDecimal("anchura")
            dimw = lc.GetDataDecimal("altura")

            If tipo_conc = ETipoLinea.Formula Then
                expresion = texto_concepto.Substring(1)
                If expresion.Contains("<") Then
                    esParentesis = False
                    formula = expresion.TrimStart
                    tipo_conc = ETipoLinea.Normal   ' no hay que tener en cuenta ni coeficientes negativos ni la palabra a deducir
                    If formula.StartsWith("IGUAL") Then
                        formula = formula.Substring(5)
                    ElseIf formula.StartsWith("DOBLE") Then
                        formula = formula.Substring(6)
                    ElseIf formula.StartsWith("TRIPLE") Then
                        formula = formula.Substring(6)
                    ElseIf formula.StartsWith("A DEDUCIR") Then
                        formula = formula.Substring(9)
                    ElseIf formula.StartsWith("DE") Then
                        formula = formula.Substring(2)
                    Else
                        formula = formula.Replace("a", " " + dimx.ToString + " ")
                        formula = formula.Replace("b", " " + dimy.ToString + " ")
                        formula = formula.Replace("c", " " + dimz.ToString + " ")
                        formula = formula.Replace("d", " " + dimw.ToString + " ")
                        formula = formula.Replace("p", " " + (3.1415926).ToString + " ")
                        formula = formula.Replace(",", ".")
                        dimx = 0
                        dimy = RoundDec(EvaluarExpresionAlgebraica(formula, "CERT"), decDD)
                        dimz = 0
                        dimw = 0
                    End If
                Else
                    expresion = expresion.Replace(",", ".")
                    esParentesis = True
                End If
            Else
                esParentesis = False
                expresion = texto_concepto
            End If

            If dimx = 0 Then
                cant_real = ""
            Else
                cant_real = dimx.ToString.Replace(",", ".")
            End If

            If dimy = 0 Then
                long_real = ""
            Else
                long_real = dimy.ToString.Replace(",", ".")
            End If

            If dimz = 0 Then
                ancho_real = ""
            Else
                ancho_real = dimz.ToString.Replace(",", ".")
            End If

            If dimw = 0 Then
                alto_real = ""
            Else
                alto_real = dimw.ToString.Replace(",", ".")
            End If

            If Not esParentesis Then
                If cant_real = "" Then
                    ' si hay longitud, anchura o altura ponemos la cantidad a 1
                    If long_real <> "" Or ancho_real <> "" Or alto_real <> "" Then
                        cant_real = "1"
                    End If
                End If
            End If

            If tipo_conc = ETipoLinea.Formula Then
                tipo_concepto_bc3 = "3"
            Else
                tipo_concepto_bc3 = ""
            End If
            registroM = registroM + tipo_concepto_bc3 + "\" + expresion + "\" + cant_real + "\" + long_real + "\" + ancho_real + "\" + alto_real + "\"
            posicion = posicion + 1
        Next conta

        registroM = registroM + "||"
        sw.WriteLine(registroM)

    End Sub

    ''' <summary>
    ''' Copies the attachment files of one concept into carpeta_destino. Image names are collected
    ''' into one ~G record, and one ~F record is written per other file. It is called from
    ''' GenerarBC3 after the concept's own records, while sw is open.
    ''' </summary>
    Public Sub GenerarDocumentosAdjuntosBC3(ByVal id_concepto As Long, ByVal carpeta_destino As String)

        Dim ca As clsConcepto
        Dim cmd As OleDb.OleDbCommand
        Dim codigo As String
        Dim dv As DataView
        Dim ext As String
        Dim fecha1, fecha2 As Date
        Dim id_ref As Long
        Dim conta, conta2 As Integer
        Dim documento_adjunto, registroGA, registroF, nombre, carpeta_orig, ruta_orig, ruta_dest, sql As String
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim num_conceptos, bytes_orig, bytes_dest As Long
        Dim url As String

        ca = pmt.Concepto(id_concepto)
        codigo = ca.GetDataCodigo
        If ca.tieneAdjuntos Then
            registroGA = "~G|" + codigo + "|"
            ' Only rows with an empty url are read, ordered by posicion, which fixes the order of
            ' names in the ~G record.
            sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" + CStr(id_concepto) + " AND [url]='' ORDER BY [posicion]"
            cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New Data.DataSet
            da.Fill(ds, "Adjuntos")
            dv = New DataView(ds.Tables("Adjuntos"))
            For conta = 0 To dv.Count - 1
                documento_adjunto = dv.Item(conta).Item("titulo").ToString()
                ' Rows whose title is "#" are skipped and produce no record.
                If documento_adjunto <> "#" Then
                    nombre = dv.Item(conta).Item("nombre_archivo").ToString
                    id_ref = dv.Item(conta).Item("id_referencia")
                    ' The extension is lowercased and includes the dot, so Foto.JPG gives ".jpg".
                    ' A name without a dot gives an empty extension and is therefore treated as a
                    ' non-image file.
                    If nombre.Contains(".") Then
                        ext = nombre.ToLower.Substring(nombre.LastIndexOf("."))
                    Else
                        ext = ""
                    End If
                    ' archivo original
                    carpeta_orig = pmt.rutaAdjuntos & "\" & CStr(id_ref)
                    ruta_orig = carpeta_orig & "\" & nombre

                    If Not ExisteArchivo(ruta_orig) Then
                        url = dv.Item(conta).Item("url").ToString
                        If url <> "" Then
                            modTDB.DescargarArchivo(url, ruta_orig)
                        End If
                    End If

                    ' archivo de destino
                    ruta_dest = carpeta_destino & "\" & nombre
                    ' An existing target of the same size is reused as it is. A different size
                    ' means a name clash, so the file is copied under the concept code as a
                    ' prefix: plano.pdf of concept E01 becomes E01.plano.pdf.
                    If ExisteArchivo(ruta_dest) Then
                        fecha1 = My.Computer.FileSystem.GetFileInfo(ruta_orig).CreationTime
                        fecha2 = My.Computer.FileSystem.GetFileInfo(ruta_dest).CreationTime
                        bytes_dest = My.Computer.FileSystem.GetFileInfo(ruta_dest).Length
                        bytes_orig = My.Computer.FileSystem.GetFileInfo(ruta_orig).Length
                        If bytes_dest <> bytes_orig Then
                            nombre = codigo & "." & nombre
                            ruta_dest = carpeta_destino & "\" & nombre
                            ' If the prefixed target is open, the copy is skipped, but the
                            ' prefixed name is still written to the record.
                            If Not IsFileOpen(ruta_dest) Then
                                Call CopiarArchivo(ruta_orig, ruta_dest)
                            End If
                        End If
                    Else
                        Call CopiarArchivo(ruta_orig, ruta_dest)
                    End If
                    ' These extensions go into the ~G record; any other file gets its own ~F
                    ' record with type 0.
                    If ext = ".bmp" Or ext = ".pcx" Or ext = ".gif" Or ext = ".jpg" Or ext = ".png" Or ext = ".tif" Or ext = ".wmf" Or ext = ".dxf" Then
                        registroGA = registroGA + nombre + "\"
                    Else
                        registroF = "~F|" + codigo + "|0\" + nombre + "\\|"
                        sw.WriteLine(registroF)
                    End If
                End If
            Next
            ' The ~G record is written only when at least one image name was appended after the
            ' initial prefix.
            If registroGA <> "~G|" & codigo & "|" Then
                registroGA = registroGA + "|"
                sw.WriteLine(registroGA)
            End If
        End If

    End Sub

    ''' <summary>
    ''' For each concept that has children, is not a chapter and matches mascara, writes a
    ''' standalone BC3 to updates\yyyyMMdd\BC3\code\code.bc3 under the project folder. The file
    ''' holds the concept and its descendants down to three levels.
    ''' </summary>
    Public Sub GenerarArchivosBC3(ByVal mascara As String)

        Dim ruta_destino, sql, fecha, nombre_fichero, s, destino_bc3 As String
        Dim hay_registro_c As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim id_capitulo, id_partida, id_descompuesto1, id_hijo1, id_descompuesto2, id_hijo2, id_descompuesto3 As Long
        Dim c, c2, c3 As clsConcepto
        Dim d, d2, d3 As clsDescomposicion
        Dim dv As DataView
        Dim a() As Long
        Dim conta, conta2, conta3, conta4 As Integer

        fecha = DateAndTime.Now.ToString("yyyyMMdd")
        ruta_destino = pmt.rutaDirectorio
        ruta_destino = ruta_destino & "\updates\" & fecha & "\BC3\"
        CrearCarpeta(ruta_destino)
        frmMain.Cursor = Cursors.WaitCursor

        ' An empty mask selects every concept with idx above 0 that appears as a padre in
        ' Descomposiciones. Otherwise codigo must also match the mask with LIKE.
        If mascara = "" Then
            sql = "SELECT idx FROM Conceptos WHERE ([idx]>0) AND ([idx] IN (SELECT DISTINCT padre FROM Descomposiciones)) ORDER BY [codigo]"
        Else
            sql = "SELECT idx FROM Conceptos WHERE (codigo LIKE ?) AND ([idx]>0) AND ([idx] IN (SELECT DISTINCT padre FROM Descomposiciones)) ORDER BY [codigo]"
        End If

        cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
        ' OleDb binds "?" parameters by position, so the single value added here fills the one
        ' placeholder.
        If mascara <> "" Then cmd.Parameters.AddWithValue("@mascara", mascara)
        Dim da As New OleDb.OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds, "Conceptos")

        dv = New DataView(ds.Tables("Conceptos"))
        frmMain.IniciarBarraProgreso(dv.Count)

        For conta = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(conta)
            id_capitulo = dv.Item(conta).Item("idx")
            c = pmt.Concepto(id_capitulo)
            nombre_fichero = c.GetDataCodigo
            frmMain.txtInfo.Text = "Generando BC3 parciales: " + nombre_fichero
            d = c.Descomposicion
            If d.numeroHijos > 0 And Not c.esCapitulo Then
                CrearCarpeta(ruta_destino & nombre_fichero)
                destino_bc3 = ruta_destino & nombre_fichero + "\" + nombre_fichero + ".bc3"
                ' This reuses the module fs and sw fields, closed at the end of this concept, so
                ' the GenerarConceptoBC3 calls below write into this partial file.
                fs = New FileStream(destino_bc3, FileMode.Create, FileAccess.Write)
                fs.Close()
                fs = New FileStream(destino_bc3, FileMode.Open, FileAccess.Write)
                sw = New StreamWriter(fs, Encoding.GetEncoding(1252))
                ' The header records are fixed rather than read from pmt. The root ~D lists the
                ' concept once with factor 1 and rendimiento 0.
                registroV = "~V|DALRODEX S.A.|" + "FIEBDC-3/2012\" + fecha + "|" + VER_NORNEDOR + "|\|ANSI|||||"
                sw.WriteLine(registroV)
                registroK = "~K|2\2\2\3\2\2\2\2\EUR\|0\0\0\0|3\2\\3\3\\2\2\2\2\2\2\2\2\EUR\||"
                sw.WriteLine(registroK)
                registroC = "~C|RAIZ##||" & nombre_fichero & "|0\|" & fecha & "\|0|"
                sw.WriteLine(registroC)
                registroD = "~D|RAIZ##|" + nombre_fichero + "\1\0\|"
                sw.WriteLine(registroD)

                ' Archivos de descomposiciones

                s = "<" + CStr(id_capitulo) + ">"
                ReDim a(0)
                a(0) = id_capitulo
                c = pmt.Concepto(id_capitulo)
                d = c.Descomposicion
                For conta2 = 0 To d.numeroHijos - 1
                    id_descompuesto1 = d.data_view(conta2).Item("hijo")
                    If Not s.Contains("<" + CStr(id_descompuesto1) + ">") Then
                        s = s + "<" + CStr(id_descompuesto1) + ">"
                        ' ReDim Preserve grows the array by one slot, and the new id goes into the
                        ' last slot, keeping discovery order.
                        ReDim Preserve a(a.Length)
                        a(a.Length - 1) = id_descompuesto1
                        c2 = pmt.Concepto(id_descompuesto1)
                        d2 = c2.Descomposicion
                        For conta3 = 0 To d2.numeroHijos - 1
                            id_hijo1 = d2.data_view(conta3).Item("hijo")
                            If Not s.Contains("<" + CStr(id_hijo1) + ">") Then
                                s = s + "<" + CStr(id_hijo1) + ">"
                                ReDim Preserve a(a.Length)
                                a(a.Length - 1) = id_hijo1
                                c3 = pmt.Concepto(id_hijo1)
                                d3 = c3.Descomposicion
                                ' Ids at this third level are added, but their own children are
                                ' not expanded further.
                                For conta4 = 0 To d3.numeroHijos - 1
                                    id_hijo2 = d3.data_view(conta4).Item("hijo")
                                    If Not s.Contains("<" + CStr(id_hijo2) + ">") Then
                                        s = s + "<" + CStr(id_hijo2) + ">"
                                        ReDim Preserve a(a.Length)
                                        a(a.Length - 1) = id_hijo2
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next

                ' Each call writes ~C, ~D and ~T for one collected concept in "REAL" mode, in the
                ' order the ids were collected.
                For conta2 = 0 To a.Length - 1
                    GenerarConceptoBC3(a(conta2), "REAL")
                Next
                sw.Close()
                fs.Close()
            End If

            ' The cached Conceptos and Descomposiciones tables are emptied after every concept,
            ' whether or not a file was written.
            pmt.ClearDataSet("Conceptos")
            pmt.ClearDataSet("Descomposiciones")
            My.Application.DoEvents()

        Next
        frmMain.AsignarPorcentajeProgreso(dv.Count)
        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Uses the same concept selection and the same dated folder as GenerarArchivosBC3, but writes
    ''' code.html: a summary row, the long text, and a table of the decomposition lines.
    ''' </summary>
    Public Sub GenerarArchivosHTML(ByVal mascara As String)

        Dim ruta_html, sql, fecha, nombre_fichero, precio_unidad, contenido_final As String
        Dim hay_registro_c As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim id_capitulo, id_partida, id_hijo As Long
        Dim c, c_hijo As clsConcepto
        Dim d As clsDescomposicion
        Dim dv As DataView
        Dim texto_corto, texto_largo, destino_html, codigo, unidad, variable As String
        Dim resumen, precio, resultado_parcial, resultado_total As Decimal
        Dim conta, conta2 As Integer

        fecha = DateAndTime.Now.ToString("yyyyMMdd")
        ruta_html = pmt.rutaDirectorio
        ruta_html = ruta_html & "\updates\" & fecha & "\BC3\"
        CrearCarpeta(ruta_html)
        frmMain.Cursor = Cursors.WaitCursor

        If mascara = "" Then
            sql = "SELECT idx FROM Conceptos WHERE ([idx]>0) AND ([idx] IN (SELECT DISTINCT padre FROM Descomposiciones)) ORDER BY [codigo]"
        Else
            sql = "SELECT idx FROM Conceptos WHERE (codigo LIKE ?) AND ([idx]>0) AND ([idx] IN (SELECT DISTINCT padre FROM Descomposiciones)) ORDER BY [codigo]"
        End If

        cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
        If mascara <> "" Then cmd.Parameters.AddWithValue("@mascara", mascara)
        Dim da As New OleDb.OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        da.Fill(ds, "Conceptos")

        dv = New DataView(ds.Tables("Conceptos"))
        frmMain.IniciarBarraProgreso(dv.Count)

        For conta = 0 To dv.Count - 1
            frmMain.AsignarPorcentajeProgreso(conta)
            id_capitulo = dv.Item(conta).Item("idx")
            c = pmt.Concepto(id_capitulo)
            nombre_fichero = c.GetDataCodigo
            precio_unidad = c.GetDataUnidades
            texto_corto = c.GetDataTextoCorto
            texto_largo = c.GetDataTextoLargo
            resumen = c.GetDataPrecio
            frmMain.txtInfo.Text = "Generando HTML parciales: " + nombre_fichero
            d = c.Descomposicion
            ' Same condition as the BC3 variant: the concept must have children and must not be a
            ' chapter.
            If d.numeroHijos > 0 And Not c.esCapitulo Then
                If resumen = 0 Then Debug.Print("")
                CrearCarpeta(ruta_html & nombre_fichero)
                destino_html = ruta_html & nombre_fichero & "\" & nombre_fichero & ".html"
                fs = New FileStream(destino_html, FileMode.Create, FileAccess.Write)
                fs.Close()
                fs = New FileStream(destino_html, FileMode.Open, FileAccess.Write)
                sw = New StreamWriter(fs, Encoding.GetEncoding(1252))

                ' Estructura del contenido del archivo html
                contenido_final = ""
                contenido_final = contenido_final + "<html>[=]"
                contenido_final = contenido_final + "<head>[=]"
                contenido_final = contenido_final + "<meta http-equiv=[']Content-Type['] content=[']text/html; charset=ISO-8859-1['] />[=]"
                contenido_final = contenido_final + "<title>[=]"
                contenido_final = contenido_final + "[»]" & nombre_fichero & "[=]"
                contenido_final = contenido_final + "</title>[=]"
                contenido_final = contenido_final + "</head>[=]"
                ' The page calls print() when it is loaded.
                contenido_final = contenido_final + "<body onload=[']javascript:print()[']>[=]"

                ' Tabla con la información resumen del concepto
                contenido_final = contenido_final + "[»]<table cellspacing=[']5px[']>[=]"
                contenido_final = contenido_final + "[»][»]<tr>[=]"
                contenido_final = contenido_final + "[»][»][»]<td><b>" & nombre_fichero & "</b></td>[=]"
                contenido_final = contenido_final + "[»][»][»]<td>" & precio_unidad & "</td>[=]"
                contenido_final = contenido_final + "[»][»][»]<td>" & texto_corto & "</td>[=]"
                contenido_final = contenido_final + "[»][»][»]<td>" & resumen & " &euro;</td>[=]"
                contenido_final = contenido_final + "[»][»]</tr>[=]"
                contenido_final = contenido_final + "[»]</table>[=]"
                contenido_final = contenido_final + "[»]<br>[=]"
                contenido_final = contenido_final + "[»]<table>[=]"
                contenido_final = contenido_final + "[»][»]<tr valign=[']top[']>[=]"
                contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:justify[']>" & texto_largo & "</td>[=]"
                contenido_final = contenido_final + "[»][»]</tr>[=]"
                contenido_final = contenido_final + "[»]</table>[=]"
                contenido_final = contenido_final + "[»]<br>[=]"

                ' Tabla con la descomposición del concepto
                contenido_final = contenido_final + "[»]<table style=[']font-family:Calibri;font-size:11px[']>[=]"
                contenido_final = contenido_final + "[»][»]<tbody><tr style=[']text-align:left[']>[=]"
                contenido_final = contenido_final + "[»][»][»]<th>&nbsp;Código</th>[=]"
                contenido_final = contenido_final + "[»][»][»]<th>&nbsp;Ud</th>[=]"
                contenido_final = contenido_final + "[»][»][»]<th>&nbsp;Descripción</th>[=]"
                contenido_final = contenido_final + "[»][»][»]<th>&nbsp;Cantidad</th>[=]"
                contenido_final = contenido_final + "[»][»][»]<th>&nbsp;Precio</th>[=]"
                contenido_final = contenido_final + "[»][»][»]<th>&nbsp;Importe</th>[=]"
                contenido_final = contenido_final + "[»][»]</tr>[=]"

                ' Descomposición del Concepto html (sólo si su precio es distinto de cero)
                If resumen > 0 Then
                    For conta2 = 0 To d.numeroHijos - 1
                        id_hijo = d.data_view(conta2).Item("hijo")
                        c_hijo = pmt.Concepto(id_hijo)
                        codigo = c_hijo.GetDataCodigo
                        unidad = c_hijo.GetDataUnidades
                        texto_corto = c_hijo.GetDataTextoCorto
                        precio = c_hijo.GetDataPrecio
                        ' Quantity and amount come from the cant_real and imp_real columns of the
                        ' decomposition row. An empty value is shown as 0.
                        variable = d.data_view(conta2).Item("cant_real").ToString
                        If variable = "" Then
                            Debug.Print("")
                            resultado_parcial = 0
                        Else
                            resultado_parcial = TDec(variable)
                        End If
                        variable = d.data_view(conta2).Item("imp_real").ToString
                        If variable = "" Then
                            Debug.Print("")
                            resultado_total = 0
                        Else
                            resultado_total = TDec(variable)
                        End If

                        contenido_final = contenido_final + "[»][»]<tr style=[']color:#223355[']>[=]"
                        contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:left[']>" & codigo & "</td>[=]"
                        contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:center[']>" & unidad & "</td>[=]"
                        contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:left[']>" & texto_corto & "</td>[=]"
                        contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:right[']>" & Format3D(resultado_parcial.ToString) & "</td>[=]"
                        contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:right[']>" & Format2D(precio.ToString) & "</td>[=]"
                        contenido_final = contenido_final + "[»][»][»]<td style=[']text-align:right[']>" & Format2D(resultado_total.ToString) & "</td>[=]"
                        contenido_final = contenido_final + "[»][»]</tr>[=]"
                    Next
                End If

                ' Cierre de Tabla
                contenido_final = contenido_final + "[»]</table>[=]"
                contenido_final = contenido_final + "</body>[=]"
                contenido_final = contenido_final + "</html>[=]"
                ' The replacements run over the whole page, including the texts taken from the
                ' concepts.
                contenido_final = contenido_final.Replace("[»]", vbTab)                         ' Reemplazar [»] por tabuladores
                contenido_final = contenido_final.Replace("[']", Chr(34))                       ' Reemplazar ['] por comillas dobles
                contenido_final = contenido_final.Replace("[=]", vbCrLf)                        ' Salto de línea
                contenido_final = contenido_final.Replace("[ ]", "&nbsp;")                      ' Reemplazar espacios normales por no-breakable

                ' Write rather than WriteLine, because the line breaks are already in the text.
                sw.Write(contenido_final)

                sw.Close()
                fs.Close()

            End If

            ' As in GenerarArchivosBC3, the cached tables are emptied after every concept.
            pmt.ClearDataSet("Conceptos")
            pmt.ClearDataSet("Descomposiciones")
            My.Application.DoEvents()

        Next

        frmMain.AsignarPorcentajeProgreso(dv.Count)
        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Cursors.Default

    End Sub

End Module
