' Compares the long texts of the items in budget pmt (A) with those in pmtB (B), chapter by
' chapter, and builds an HTML table of the differences. It also prepares and previews the report
' database for listing 1. Listado_ComparativaTextos_Capitulo walks a chapter's decomposition and
' recurses into sub-chapters, giving each child its own slice of the progress bar. For each item
' it looks the item up in B, checks that B's chapter contains it, and outputs rows only for
' missing items or differing texts. CrearListadoConjunto1 resolves the logo file, builds the
' report base, writes header and preference rows into informe_cnn, loads them into informe_ds and
' opens preview "LC1".
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Data.OleDb
Imports Microsoft
Imports ADODB
Imports System.Runtime.InteropServices.Marshal

Partial Module modReports

    ''' <summary>
    ''' Returns the HTML for the children of capitulo_hijo. sub_id and id are ByRef counters that
    ''' keep advancing through the recursion, so the caller sees the totals. inicio_progreso and
    ''' fin_progreso bound the progress values this call may report. capitulo_padre and
    ''' pos_cap_padre are passed down unchanged.
    ''' </summary>
    Private Function Listado_ComparativaTextos_Capitulo(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, _
                                                        ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long, _
                                                        ByVal inicio_progreso As Integer, ByVal fin_progreso As Integer) As String
        Dim tabla_precios As String = ""
        Dim sub_capitulo As String
        Dim cod_uni_longitud As Integer = 0

        Dim k As clsConcepto
        Dim m As clsDescomposicion
        Dim num_hijos As Integer
        Dim partida As clsPartida
        Dim i As Integer

        Dim sub_presupuesto As Boolean
        Dim codigo_concepto As String
        Dim uni_concepto As String
        Dim tlargo_concepto As String
        Dim tcorto_concepto As String
        Dim es_capitulo As Boolean
        Dim p As Long
        Dim posicion_concepto As Integer
        Dim concepto_existe_en_Bcapitulo As Boolean
        Dim rs As OleDb.OleDbCommand

        Dim capituloB As clsConcepto
        Dim ConceptoB As clsConcepto
        Dim idxCapituloB As Long
        Dim idxConceptoB As Long
        Dim sqlExisteDescomposicion As String
        Dim filasAfectadas As String
        Dim tlargo_conceptoB As String

        Dim j As Integer
        Dim con_diferencias As Boolean
        Dim hay_diferencias As Boolean
        Dim total_diferencias As Integer = 0

        Dim txtA As String
        Dim txtB As String

        cod_uni_longitud = 0

        k = pmt.Concepto(capitulo_hijo)
        m = k.Descomposicion
        num_hijos = m.numeroHijos
        Dim from_progreso As Integer = inicio_progreso
        Dim to_progreso As Integer = fin_progreso
        Dim total_progreso As Integer = to_progreso - from_progreso
        Dim progreso_linea As Decimal = 0
        ' Progress per child, for example a range of 20 to 80 with 4 children gives 15, so child
        ' i=2 reports 20+30=50. With no children this stays 0 and the loop body never runs.
        If num_hijos > 0 Then progreso_linea = CDec(total_progreso) / num_hijos
        Dim posicion As Integer
        tabla_precios &= "<TABLE border=[']0[']>[=]"
        For i = 0 To num_hijos - 1
            posicion = from_progreso + Floor(i * progreso_linea)
            frmMain.AsignarPorcentajeProgreso(posicion)
            'Conseguir la partida i del capitulo
            Dim idx As Long = m.data_view(i)("idx")
            partida = pmt.Partida(idx)

            sub_presupuesto = False

            'Datos del concepto del capitulo/partida
            p = partida.GetDataLong("hijo")
            k = pmt.Concepto(p)
            codigo_concepto = k.GetDataCodigo
            frmMain.txtInfo.Text = capitulo_hijo & "." & codigo_concepto
            ' Defaults to compared, so outside SELECCION_PARTIDAS mode every leaf item is checked.
            sub_presupuesto = True
            uni_concepto = k.GetDataUnidades
            tcorto_concepto = k.GetDataTextoCorto
            tlargo_concepto = k.GetDataTextoLargo
            es_capitulo = k.esCapitulo

            If es_capitulo = True Then
                sub_id += 1
                id += 1
                ' A sub-chapter gets the span from its own start to the next child's start, which
                ' is 50 to 65 in the example above.
                Dim to_sub As Integer = from_progreso + Floor((i + 1) * progreso_linea)
                ' The recursive result is appended under a bold heading with the sub-chapter's
                ' code and short text.
                sub_capitulo = Listado_ComparativaTextos_Capitulo(capitulo_padre, codigo_concepto, pos_cap_padre, sub_id, prof + 1, id, posicion, to_sub)
                If sub_capitulo <> "" Then
                    tabla_precios &= "<FONT style=[']font-family:tahoma;font-size:14;font-weight:bold[']>[=]"
                    tabla_precios &= codigo_concepto & " " & tcorto_concepto & "</FONT><BR><BR>[=]"
                    tabla_precios &= sub_capitulo
                End If
            Else
                If tipo_seleccion = "SELECCION_PARTIDAS" Then
                    posicion_concepto = partida.GetDataPosicion + 1
                    ' Only items whose grid row is selected are compared, and that row is the
                    ' item's position plus one.
                    sub_presupuesto = frmGrid1.FlexGrid.Rows(posicion_concepto).Selected
                End If

                If sub_presupuesto = True Then
                    ' Both the chapter code and the item code must exist in B. 'And' evaluates
                    ' both lookups even when the first one fails.
                    concepto_existe_en_Bcapitulo = pmtB.ExisteConcepto(capitulo_hijo) And pmtB.ExisteConcepto(codigo_concepto)
                    If concepto_existe_en_Bcapitulo = True Then
                        capituloB = pmtB.Concepto(capitulo_hijo)
                        idxCapituloB = capituloB.GetDataLong("idx")
                        ConceptoB = pmtB.Concepto(codigo_concepto)
                        idxConceptoB = ConceptoB.GetDataLong("idx")
                        tlargo_conceptoB = ConceptoB.GetDataTextoLargo

                        ' Counts the B decomposition links from B's chapter idx to B's item idx. A
                        ' count of zero means the item exists in B but not inside this chapter, so
                        ' it is reported as missing.
                        sqlExisteDescomposicion = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & idxCapituloB & " AND [hijo]=" & idxConceptoB
                        rs = New OleDb.OleDbCommand(sqlExisteDescomposicion, pmtB.cnn)
                        filasAfectadas = rs.ExecuteScalar.ToString

                        'si el concepto existe en B pero no como contenido del concepto del capitulo padre
                        If TLng(filasAfectadas) = 0 Then
                            tabla_precios &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                            tabla_precios &= "<TD colspan=[']4['] style=[']font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                            tabla_precios &= codigo_concepto & "  (no existe en el presupuesto B)</TD></TR>[=]"
                        Else
                            con_diferencias = False
                            hay_diferencias = False
                            ' An empty B text is never treated as a difference. Otherwise any
                            ' inequality marks the item.
                            If tlargo_conceptoB <> "" Then
                                If tlargo_concepto <> tlargo_conceptoB Then
                                    con_diferencias = True
                                End If
                            End If

                            If con_diferencias = True Then
                                total_diferencias += 1

                                ' Each differing item gets a spacer row, a green header row with
                                ' its code and short text, and then A's full text.
                                tabla_precios &= "<tr><td></td><td><br/></td></tr>"
                                tabla_precios &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                                tabla_precios &= "<TD style=[']width:800px;background:lightgreen;font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                                tabla_precios &= codigo_concepto & "&nbsp;&nbsp;&nbsp;&nbsp; " & tcorto_concepto & "</TD></TR>[=]"

                                tabla_precios &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                                tabla_precios &= "<TD style=[']width:800px;font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                                tabla_precios &= "&nbsp;&nbsp;&nbsp;&nbsp; A) " & tlargo_concepto & "<span style=[']color:gray[']></span></TD></TR>[=]"

                                txtA = tlargo_concepto
                                txtB = tlargo_conceptoB
                                ' Counts the common leading characters in j and stops at the first
                                ' mismatch. If B runs out first, hay_diferencias marks B as a
                                ' truncated prefix of A. If A runs out first, the loop ends with
                                ' hay_diferencias still False.
                                j = 0
                                Do While txtA.Length > 0
                                    If txtB.Length > 0 Then
                                        If txtA(0) = txtB(0) Then
                                            j += 1
                                            txtA = txtA.Substring(1)
                                            txtB = txtB.Substring(1)
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        hay_diferencias = True
                                        Exit Do
                                    End If
                                Loop

                                ' For example, A="abcd" and B="ab" gives j=2 with B exhausted, so
                                ' row B shows gray "ab" followed by a red "(falta texto)" marker.
                                If hay_diferencias = True Then
                                    tabla_precios &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                                    tabla_precios &= "<TD style=[']width:800px;font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                                    tabla_precios &= "&nbsp;&nbsp;&nbsp;&nbsp; B) <span style=[']color:gray[']>" & tlargo_concepto.Substring(0, j) & "</span><span style=[']color:red[']>(falta texto)</span></TD></TR>[=]"

                                Else
                                    ' For example, A="abcd" and B="abXd" gives j=2, so row B shows
                                    ' the shared "ab" in gray followed by B's remaining "Xd".
                                    tabla_precios &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                                    tabla_precios &= "<TD style=[']width:800px;font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                                    tabla_precios &= "&nbsp;&nbsp;&nbsp;&nbsp; B) <span style=[']color:gray[']>" & tlargo_concepto.Substring(0, j) & "</span>" & tlargo_conceptoB.Substring(j) & "</TD></TR>[=]"
                                End If

                            Else
                                'no imprimir nada
                            End If
                        End If

                    Else
                        ' This is reached when the chapter or the item code is absent from B
                        ' altogether.
                        tabla_precios &= "<TR><TD>&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;</TD>"
                        tabla_precios &= "<TD colspan=[']4['] style=[']font-family:tahoma;font-size:14px;font-weight:bold['] align=[']left[']>[=]"
                        tabla_precios &= codigo_concepto & "  (no existe en el presupuesto B)</TD></TR>[=]"
                    End If
                End If
                ' sub_id advances once per leaf item here, and a chapter advances it before
                ' recursing. id advances once for every child.
                sub_id += 1
            End If
            id += 1
        Next
        ' A trailing blank row is added only when this call itself reported no differing texts.
        If total_diferencias = 0 Then
            tabla_precios &= "<tr><td><br/></td></tr>"
        End If
        tabla_precios &= "</table>[=]"
        Return tabla_precios

    End Function

    ''' <summary>
    ''' Builds the report data for listing 1 and opens its preview. Header values come from pmt's
    ''' stored data, and the logo is resolved from settings or attachments.
    ''' </summary>
    Public Sub CrearListadoConjunto1()
        Dim sqlInsert As String
        Dim rs As OleDb.OleDbCommand

        RecuperarCabecerasLC()
        fecha = pmt.GetOtrosDatos("fecha", "")
        ' The page number defaults to 1, and the logo is enabled only when the stored value is
        ' exactly "SI".
        numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))
        con_logo = pmt.GetOtrosDatos("con_logo", "NO") = "SI"

        If con_logo = True Then
            ' When the shared setting imgLogoAll is "SI", the logo path from the settings takes
            ' precedence over the budget's own.
            If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "")
            Else
                ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
            End If

            ' Fallback is the file named by nombreImagenLogo in the budget's attachments subfolder
            ' "0".
            If ExisteArchivo(ruta_logo) = False Then
                ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
            End If
            ' When no logo file is found, the path is cleared and the temp logo.jpg is deleted, so
            ' no earlier copy is left for the report.
            If ExisteArchivo(ruta_logo) = False Then
                ruta_logo = ""
                EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
            Else
                CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
            End If
        Else
            ruta_logo = ""
            EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
        End If


        ' Runs before the inserts below, which write into informe_cnn.
        CrearInformeBase_ResumenComplejo()

        ' The page number is concatenated into the SQL, and the text fields are bound to the '?'
        ' placeholders. OleDb binds by position, so the AddWithValue calls must stay in
        ' placeholder order. Any Nothing value is replaced with an empty string.
        sqlInsert = "INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, cab2, fecha, pagina, titulo, nota, notaSup, total_en_letra) " & _
                               "VALUES(1, ?, ?, ?, ?, " & numero_pagina & _
                               ", ?, ?, ?, '')"
        rs = New OleDb.OleDbCommand(sqlInsert, informe_cnn)
        rs.Parameters.AddWithValue("@nombrePresupuesto", If(nombre_presupuesto, ""))
        rs.Parameters.AddWithValue("@cab1", If(cabecera1, ""))
        rs.Parameters.AddWithValue("@cab2", If(cabecera2, ""))
        rs.Parameters.AddWithValue("@fecha", If(fecha, ""))
        rs.Parameters.AddWithValue("@titulo", If(titulo, ""))
        rs.Parameters.AddWithValue("@nota", If(nota_inferior, ""))
        rs.Parameters.AddWithValue("@notaSup", If(nota_superior, ""))
        rs.ExecuteNonQuery()

        ' The Boolean variables are concatenated as True/False literals. Page numbering is always
        ' on and points are always off.
        sqlInsert = "INSERT INTO Preferencias(con_porcentajes, con_logo, con_numero_pagina, con_puntos, con_imagen) " & _
                               "VALUES(" & con_porcentajes & ", " & con_logo & ", True, False, " & con_imagen & ")"
        rs = New OleDb.OleDbCommand(sqlInsert, informe_cnn)
        rs.ExecuteNonQuery()

        ' The main part's tables, loaded into informe_ds as the other listings load theirs.
        informe_ds = New DataSet
        ' Both rows are read back into a fresh informe_ds, which replaces any previous dataset
        ' before the preview is loaded.
        Dim da As New OleDbDataAdapter(New OleDbCommand("SELECT * FROM otrosDatos", informe_cnn))
        da.Fill(informe_ds, "otrosDatos")
        da = New OleDbDataAdapter(New OleDbCommand("SELECT * FROM Preferencias", informe_cnn))
        da.Fill(informe_ds, "Preferencias")

        ' Opens the preview for listing code "LC1".
        CargarVistaPrevia("LC1")
    End Sub
End Module
