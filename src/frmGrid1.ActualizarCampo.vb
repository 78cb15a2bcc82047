' Commits one edited cell of the main budget grid to the project model and then refreshes the
' views that depend on it. The column name of col_actual picks the branch, and id_linea_actual
' (read from the row's hidden "idx" column) picks the partida and, through its "hijo" link, the
' concept being edited. Text columns write to the concept and change the cell itself. Code edits
' can create a new concept and partida for an empty row or relink the row to another concept.
' Price, quantity and percentage edits go through confirmations before changing decompositions,
' measurement lines or certification lines. Most paths end at the hecho label, which redraws the
' active partida and refocuses the grid; the early Exit Sub paths skip that redraw.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Partial Public Class frmGrid1
	Inherits System.Windows.Forms.Form
	
	
	Public Sub ActualizarCampo(ByVal valor As String)
        Dim codigo As String
        Dim idlrc As Long
        Dim idLineaM, idLineaC As Long
	Dim SQL As String
        Dim cantidad2 As Decimal
        Dim adoComm As System.Data.OleDb.OleDbCommand
	Dim codigoActual As String
        Dim gPartidaActiva As clsPartida
        Dim gConceptoActivo As clsConcepto
        gPartidaActiva = Nothing
        gConceptoActivo = Nothing
        Dim nombreCampo As String
	' The column's Name, not its caption or index, decides which branch runs below, so renaming a
	' grid column silently disables its editing logic.
	nombreCampo = FlexGrid.Cols(col_actual).Name

	' An unchanged value is ignored for every column except condiciones and formula, which are
	' always reformatted and re-evaluated even when the text is the same.
	If nombreCampo <> "condiciones" And nombreCampo <> "formula" Then
            If valor = texto_anterior Then
                Exit Sub
            End If
        End If
        Dim intReg As Long
        ' intReg is the concept that owns the rows currently shown: 0 at the root path "/",
        ' otherwise the last node of ruta_grid1. It is used for the self-containment check and as
        ' the parent of any new partida.
        If ruta_grid1 = "/" Then
            intReg = 0
        Else
            intReg = GetLastNode(ruta_grid1)
        End If
        ' Demo limit on the whole Conceptos table: with 151 or more concepts every edit is
        ' refused, while 150 still allows editing. The partida is redrawn so the cell shows its
        ' stored value again.
        If version_estudiantes Then
            SQL = "SELECT COUNT(*) AS total FROM Conceptos"
            adoComm = New System.Data.OleDb.OleDbCommand(SQL, pmt.cnn)
            If CInt(adoComm.ExecuteScalar) > 150 Then
                MessageBox.Show("Ha llegado al número máximo de conceptos para la versión demostrativa." _
                    & vbCrLf & "Si desea adquirir la versión completa seleccione la opción correspondiente en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ActualizarPartidaActiva()
                FlexGrid.Focus()
                Exit Sub
            End If
        End If

        ' A value of 0 in "idx" marks a grid row that has no partida yet, which only a code entry
        ' can fill.
        id_linea_actual = FlexGrid.GetData(row_actual, "idx")
    ' Miro si estoy eligiendo los capitulos y subcapitulos o si estoy estableciendo el detalle de las unidades de obra y partidas de la obra o proyecto.
	If version_estudiantes Then
            If vista_capitulos Then

                SQL = "SELECT COUNT(*) AS total FROM Conceptos"
                adoComm = New System.Data.OleDb.OleDbCommand(SQL, pmt.cnn)
                If CInt(adoComm.ExecuteScalar) > 3 Then
                    MessageBox.Show("En la versión demostrativa no se pueden sobrepasar los " & 3 & " capítulos (o subcapítulos)." _
                        & vbCrLf & "Si desea adquirir la versión completa seleccione la opción correspondiente en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ActualizarPartidaActiva()
                    FlexGrid.Focus()
                    Exit Sub
                End If
            Else
                If pmt.TotalPartidas > 9 Then
                    MessageBox.Show("En la versión demostrativa no se pueden sobrepasar las " & 9 & " partidas." _
                        & vbCrLf & "Si desea adquirir la versión completa seleccione la opción correspondiente en el menú Ayuda o visite nuestra página web.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ActualizarPartidaActiva()
                    FlexGrid.Focus()
                    Exit Sub
                End If
            End If
        End If

        ' The partida and its concept are only loaded for existing rows; for a new row both stay
        ' Nothing until the codigo branch creates them.
        If id_linea_actual > 0 Then
            gPartidaActiva = pmt.Partida(id_linea_actual)

	    idlrc = gPartidaActiva.GetDataLong("hijo")
	    gConceptoActivo = pmt.Concepto(idlrc)
	End If
	
        ' Concept text fields cannot be edited on an empty row, so the previous text is put back
        ' into the cell and nothing is stored.
        If gConceptoActivo Is Nothing And (nombreCampo = "ud" Or nombreCampo = "textocorto" Or nombreCampo = "resumen" Or nombreCampo = "info" Or nombreCampo = "norma") Then
            FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
            Exit Sub
        End If
        ' Each concept text field gets the same cleanup: apostrophes become periods and |, \ and ~
        ' are removed. The unit is then limited to 3 characters after cleanup, so "m'2" is stored
        ' as "m.2".
        If nombreCampo = "ud" Then
            codigo = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
            If codigo = Nothing Then codigo = ""
            If codigo.Length > 3 Then
                MessageBox.Show("Las unidades no pueden tener una extensión superior a 3 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                Exit Sub
            End If

            gConceptoActivo.SetDataString(nombreCampo, codigo)
            ' Redraws the row from the model so the grid shows the cleaned text instead of what
            ' was typed.
            ActualizarPartidaActiva()

        ElseIf nombreCampo = "textocorto" Then
            codigo = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
            If codigo = Nothing Then codigo = ""

            gConceptoActivo.SetDataString(nombreCampo, codigo)
            ActualizarPartidaActiva()

        ElseIf nombreCampo = "resumen" Or nombreCampo = "info" Then
            codigo = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
            If codigo = Nothing Then codigo = ""

            gConceptoActivo.SetDataString(nombreCampo, codigo)
            ActualizarPartidaActiva()

        ElseIf nombreCampo = "norma" Then
            codigo = valor.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
            If codigo = Nothing Then codigo = ""

            gConceptoActivo.SetDataString(nombreCampo, codigo)
            ActualizarPartidaActiva()

        Else
	    ' Fields below are mostly per-partida, or change links and amounts, rather than plain
	    ' concept text.
	    Select Case nombreCampo
                Case "codigo"
		    
                    ' A blank code would mean detaching the row, which must be done with the Supr
                    ' key instead, so the old code is restored.
                    If valor = "" Then
                        MessageBox.Show("Para eliminar un registro seleccione la fila y pulse Supr.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                        Exit Sub
                    End If
                    ' Normalizes separators before any lookup: for example "  a/b c,1 " becomes
                    ' "a_b_c.1". The second line applies the same character cleanup used for the
                    ' text fields.
                    codigo = valor.Trim.Replace(",", ".").Replace(" ", "_").Replace("/", "_")
                    codigo = codigo.Replace("'", ".").Replace("|", "").Replace("\", "").Replace("~", "")
                    'si no el capítulo raiz...
                    If intReg > 0 Then
                        'miro si el código del concepto a insertar es el mismo que el de su capítulo
                        Dim cap As clsConcepto = pmt.Concepto(intReg)
                        ' This comparison runs before case normalization, so it ignores
                        ' letter case.
                        Dim capCodigo As String = cap.GetDataCodigo()
                        ' Refuses a code equal to the parent chapter's code, compared
                        ' case-insensitively, so a concept cannot be placed inside itself.
                        If codigo.ToUpper = capCodigo.ToUpper Then
                            MessageBox.Show("Un concepto no puede contenerse a si mismo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                            Exit Sub
                        End If
                    End If
                    ' Checked after cleanup, because input such as "|~" becomes empty only once
                    ' its characters are stripped.
                    If codigo = "" Then
                        MessageBox.Show("Código no válido.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                        Exit Sub
                    End If

                    ' The 20-character limit is applied before the case adjustment below, which
                    ' never changes the length.
                    If codigo.Length > 20 Then
                        MessageBox.Show("El codigo no puede tener una extensión superior a 20 caracteres", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                        Exit Sub

                    End If
                    ' Picks the final casing. A code that already exists in the project (pmt), or
                    ' else in the price database (db_pmt), takes that concept's stored code, so a
                    ' reference matches the existing spelling. New codes of up to 6 characters are
                    ' uppercased.
                    If pmt.ExisteConcepto(codigo) Then
                        codigo = pmt.Concepto(codigo).GetDataCodigo()
                    ElseIf db_pmt.ExisteConcepto(codigo) Then
                        codigo = db_pmt.Concepto(codigo).GetDataCodigo()
                    Else
                        If codigo.Length < 7 Then
                            codigo = codigo.ToUpper()
                        Else
                            ' Longer new codes are checked against their first 6 characters. If
                            ' that prefix names a parametric concept, the suffix is lowercased:
                            ' "abc123XY" becomes "ABC123xy" when ABC123 is parametric, and
                            ' "ABC123XY" otherwise.
                            Dim prefijo As String = TLeft(codigo, 6).ToUpper()

                            If pmt.ExisteConcepto(prefijo) Then
                                Dim conceptoPrefijo As clsConcepto = pmt.Concepto(prefijo)
                                If conceptoPrefijo.esParametrico Then
                                    codigo = prefijo & codigo.Substring(6).ToLower()
                                Else
                                    codigo = codigo.ToUpper()
                                End If
                            ElseIf db_pmt.ExisteConcepto(prefijo) Then
                                Dim conceptoPrefijo As clsConcepto = db_pmt.Concepto(prefijo)
                                If conceptoPrefijo.esParametrico Then
                                    codigo = prefijo & codigo.Substring(6).ToLower()
                                Else
                                    codigo = codigo.ToUpper()
                                End If
                            Else
                                codigo = codigo.ToUpper()
                            End If

                        End If
                    End If

                    Dim anyadiendo_concepto As Boolean
                    Dim quiere_mezclar As Boolean

                    ' Decides the flags for a concept created here. At the root it is always a
                    ' chapter and may mix subchapters with partidas when permitir_mezclar is set.
                    ' Inside a chapter it is a chapter only when the parent holds subchapters and
                    ' mixing is off, and it never gets the mixing flag.
                    If ruta_grid1 = "/" Then
                        intReg = 0
                        anyadiendo_concepto = True
                        quiere_mezclar = permitir_mezclar
                    Else
                        intReg = GetLastNode(ruta_grid1)
                        anyadiendo_concepto = pmt.Concepto(intReg).contieneSubcapitulos And Not permitir_mezclar
                        quiere_mezclar = False
                    End If

                    ' An empty row gets a blank concept plus a partida linking it under intReg, at
                    ' position row_actual - 1. The new id is written to "idx" so later edits on
                    ' this row find the partida.
                    If id_linea_actual = 0 Then
                        idlrc = pmt.CrearNuevoConcepto()
                        gConceptoActivo = pmt.Concepto(idlrc)
                        gConceptoActivo.SetDataBoolean("esCap", anyadiendo_concepto)
                        gConceptoActivo.SetDataBoolean("conSC", quiere_mezclar)
                        gConceptoActivo.SetDataString("tipo", "0")
                        gConceptoActivo.SetDataInteger("uso", 1)
                        id_linea_actual = pmt.CrearNuevaPartida(intReg, idlrc, (row_actual - 1))
                        FlexGrid.SetData(row_actual, "idx", id_linea_actual)
                        gPartidaActiva = pmt.Partida(id_linea_actual)
                    Else
                        ' Existing row: reload the partida and concept. These were loaded already
                        ' above, but this keeps the values tied to the same id_linea_actual.
                        gPartidaActiva = pmt.Partida(id_linea_actual)
                        idlrc = gPartidaActiva.GetDataLong("hijo")
                        gConceptoActivo = pmt.Concepto(idlrc)
                    End If

                    Dim orden As Integer = gPartidaActiva.GetDataPosicion()

                    codigoActual = gConceptoActivo.GetDataCodigo()

                    ' A change that only affects letter case does not relink anything: the concept
                    ' keeps its identity and only the stored spelling is replaced. This exits
                    ' without the redraw done at hecho.
                    If codigo.ToUpper = codigoActual.ToUpper Then
                        'Ya que el pase previo a mayúsculas ya se ha llevado a cabo en
                        gConceptoActivo.SetDataString("codigo", codigo)
                        Exit Sub
                    Else
                        'queremos que la vista se refresque 
                        frmMain.Cursor = Cursors.WaitCursor
                        ' The grid and the attachment and notes panels are disabled while
                        ' SetCodigoHijo relinks the partida, so no other edit or attachment change
                        ' runs against the half-updated row.
                        FlexGrid.Enabled = False
                        frmAA.gbArchivosAdjuntos.Enabled = False
                        frmAA.gbNotas.Enabled = False

                        ' Points the partida at the concept with the new code. After this call the
                        ' partida may be gone or its "hijo" may name a different concept, which is
                        ' why both cases are handled next.
                        pmt.SetCodigoHijo(id_linea_actual, codigoActual, codigo)


                        ' If the partida no longer exists, the row goes back to the empty state
                        ' (idx 0), and the controls and cursor are restored.
                        If pmt.ExistePartida(id_linea_actual) = False Then
                            id_linea_actual = 0
                            FlexGrid.SetData(row_actual, "idx", id_linea_actual)

                            FlexGrid.Enabled = True
                            frmAA.gbArchivosAdjuntos.Enabled = True
                            frmAA.gbNotas.Enabled = True

                            frmMain.Cursor = Cursors.Default

                        Else

                            ' The "hijo" is read again because after relinking the row may refer
                            ' to an existing concept instead of the one loaded before.
                            gPartidaActiva = pmt.Partida(id_linea_actual)
                            idlrc = gPartidaActiva.GetDataLong("hijo")
                            gConceptoActivo = pmt.Concepto(idlrc)


                            FlexGrid.Enabled = True
                            frmAA.gbArchivosAdjuntos.Enabled = True
                            frmAA.gbNotas.Enabled = True


                            ' The long text and attachments panels follow the concept now on the
                            ' row.
                            id_textolargo = idlrc
                            Dim textoLargo As String = gConceptoActivo.GetDataTextoLargo
                            frmAA.ActualizarAdjuntos("")


                            ' Chapter view shows only the amount column for column types; the
                            ' detail view also has a quantity column for them. Both follow
                            ' con_columnas_tipo.
                            If vista_capitulos Then
                                'Les damos el valor de con_columnas_tipo al columnas tipo aunque no vayaMos a trabajar con columnas tipo
                                FlexGrid.Cols("imp_tipo").Visible = con_columnas_tipo
                            Else
                                'Les damos el valor de con_columnas_tipo al columnas tipo aunque no vayaMos a trabajar con columnas tipo
                                FlexGrid.Cols("cant_tipo").Visible = con_columnas_tipo
                                FlexGrid.Cols("imp_tipo").Visible = con_columnas_tipo

                            End If


                            frmMain.ActualizarBarraEstado(codigo, textoLargo)

                            ' Re-lays out the grids before the cursor is released; the tooltip
                            ' hint for entering codes is shown only when the new row is not a
                            ' chapter.
                            ColocarGrids()
                            frmMain.Cursor = Cursors.Default

                            If Not anyadiendo_concepto Then
                                SetToolTip("IntroducirCodigos")
                            End If
                        End If

                    End If
					
                Case "precio"
                    ' Chapters get their price from their children, so direct edits are refused
                    ' and the row is redrawn at hecho.
                    If gConceptoActivo.esCapitulo Then
                        MessageBox.Show("No puede modificar el precio de un capítulo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        GoTo hecho
                    End If
                    ' The typed text is converted and rounded to decDUO decimals before the usage
                    ' checks and the overflow check.
                    Dim nuevoPrecio As Decimal = RoundDec(TDec(valor), decDUO)
                    ' "uso" counts how many places use the concept. Above 100, the user is warned
                    ' that repricing will be slow. From 2 to 100, outside a price database, the
                    ' user is warned that other chapters will change too. With a usage of 1 no
                    ' question is asked.
                    If (gConceptoActivo.GetDataInteger("uso") > 100) Then
                        If MessageBox.Show("El concepto a modificar aparece en gran número de descomposiciones." & vbCrLf & "Si cambia su precio el proceso tardará unos segundos. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            GoTo hecho
                        End If
                    ElseIf gConceptoActivo.GetDataInteger("uso") > 1 Then 'Comprobamos que no estamos en la base de precios
                        If Not pmt.esBasePrecios Then
                            If MessageBox.Show("La partida aparece en otros capítulos, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                GoTo hecho
                            End If
                        End If
                    End If

                    'comprobaciones para evitar errores por desbordamiento
                    If (isOverFlow(nuevoPrecio)) Then
                        GoTo hecho
                    End If

                    Dim descomp As clsDescomposicion = gConceptoActivo.Descomposicion()

                    ' A typed price replaces any decomposition. Confirmation is only asked when
                    ' the decomposition adds up to a nonzero value; one that sums to zero is
                    ' removed silently.
                    If descomp.numeroHijos() > 0 Then
                        If Not descomp.GetSumaReal = 0 Then
                            If MessageBox.Show("Al modificar directamente el precio de una partida se elimina su descomposición, ¿desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                GoTo hecho
                            End If
                        End If

                        'Destruimos la descomposición
                        descomp.Eliminar()
                    End If

                    frmMain.Cursor = Cursors.WaitCursor

                    ' Stores the price and then propagates it through
                    ' pmt.ActualizarIncidenciasConceptoPC. The decomposition grid is refreshed
                    ' only when frmGrid2 is open.
                    gConceptoActivo.SetPrecio(nuevoPrecio)
                    pmt.ActualizarIncidenciasConceptoPC(idlrc, nuevoPrecio)
                    If (isOpen("frmGrid2")) Then
                        ActualizarDescomposicion()
                    End If
                    frmMain.Cursor = Cursors.Default

                Case "precio2"
                    ' Read-only column: only a notice is shown, and the cell is redrawn from the
                    ' model at hecho.
                    MessageBox.Show("No se puede editar el valor de esta columna.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case "cant_tipo", "cant_real", "cant_cert"
                    ' All three quantity columns share the chapter check, the rounding to decDS
                    ' decimals and the overflow check; only cant_real and cant_cert then adjust
                    ' their detail lines.
                    If gConceptoActivo.esCapitulo() Then
                        MessageBox.Show("No se pueden modificar las cantidades de un capítulo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        GoTo hecho
                    End If

                    cantidad2 = RoundDec(TDec(valor), decDS)
                    'comprobaciones para evitar errores por desbordamiento
                    If (isOverFlow(cantidad2)) Then
                        GoTo hecho
                    End If

                    ' Typing a measured quantity over existing measurement lines. If the current
                    ' total is nonzero, the lines are deleted after confirmation so the typed
                    ' value stands alone.
                    If nombreCampo = "cant_real" Then
                        Dim lr As clsLineasMedicion = gPartidaActiva.LineasMedicion()
                        If lr.numeroLineas > 0 Then
                            'Preguntamos si el usuario está seguro de querer sobreescribir las cantidades de las cantidades de la descomposición
                            'Si te equivocas de rebote te puedes cargar todo el documento de mediciones. Puede ser una desgracia si es muy grande.
                            If gPartidaActiva.GetDataDecimal("cant_real") <> 0 Then
                                If MessageBox.Show("Va a eliminar las líneas de medición de la partida" & vbCrLf & pmt.CodesRoute(ruta_grid1 & idlrc & "/") & "   ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    GoTo hecho
                                Else
                                    'Al parecer es que sí.
                                    lr.Eliminar()

                                End If

                            Else
                                'Este caso supone que ya hay lineas pero todas nulas +¿Alguna vez da este caso?
                                idLineaM = pmt.CrearNuevaLineaM(id_linea_actual, lr.numeroLineas + 1)
                                Dim lrm As clsLineaM = pmt.LineaM(idLineaM)
                                lrm.SetDataDecimal("longitud", cantidad2)
                                lrm.SetDataDecimal("parcial", cantidad2)
                            End If
                        End If

                        ActualizarLineasMedicion()

                    ElseIf nombreCampo = "cant_cert" Then
                        ' When certifications already exist (num_cert > 0), the certification
                        ' warning is shown once per session. sesion_certificada suppresses it on
                        ' later edits, and Cancel drops the edit.
                        If num_cert > 0 And Not sesion_certificada Then

                            If (MessageBox.Show(pmt.textoAdvertenciaCertificar(), "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel) Then
                                GoTo hecho
                            End If
                            sesion_certificada = True
                        End If

                        Dim lr As clsLineasCertificacion = gPartidaActiva.LineasCertificacion()
                        ' Certification lines follow the same pattern as the measurement lines. A
                        ' nonzero certified total with lines is replaced after confirmation. A
                        ' zero total with lines gets the value appended.
                        If lr.numeroLineas > 0 Then
                            If Not gPartidaActiva.GetDataDecimal("cant_cert") = 0 Then

                                If MessageBox.Show("Va a eliminar las líneas de certificación de la partida" & vbCrLf & pmt.CodesRoute(ruta_grid1 & idlrc & "/") & "   ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    GoTo hecho
                                Else
                                    lr.Eliminar()
                                End If


                            Else
                                idLineaC = pmt.CrearNuevaLineaC(id_linea_actual, lr.numeroLineas + 1)
                                Dim lrc As clsLineaC = pmt.LineaC(idLineaC)
                                lrc.SetDataDecimal("longitud", cantidad2)
                                lrc.SetDataDecimal("parcial", cantidad2)
                                'Marcamos la línea de medición con la banderita del número de certificaciones
                                lrc.SetDataInteger("modificado", num_cert)


                            End If
                        Else
                            idLineaC = pmt.CrearNuevaLineaC(id_linea_actual, 1)
                            Dim lrc As clsLineaC = pmt.LineaC(idLineaC)
                            lrc.SetDataDecimal("longitud", cantidad2)
                            lrc.SetDataDecimal("parcial", cantidad2)
                            'Marcamos la línea de medición con la banderita del número de certificaciones
                            lrc.SetDataInteger("modificado", num_cert)


                        End If

                        ActualizarLineasCertificacion()

                    End If

                    frmMain.Cursor = Cursors.WaitCursor
                    ' The typed quantity is stored on the partida after the line changes, for all
                    ' three quantity columns.
                    gPartidaActiva.SetDataCantidad(nombreCampo, cantidad2)
                    frmMain.Cursor = Cursors.Default

                    SetToolTip("Certificar")

                Case "cc1"
                    ' The free text columns cc1 to cc4 are stored on the partida without character
                    ' cleanup. The cell is updated first and put back to the old text if it
                    ' exceeds 255 characters.
                    codigo = valor
                    FlexGrid.SetData(row_actual, col_actual, codigo)
				
                    If codigo.Length > 255 Then
                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                    Else
                        gPartidaActiva.SetDataString(nombreCampo, codigo)
                    End If

                Case "cc2"
                    codigo = valor
                    FlexGrid.SetData(row_actual, col_actual, codigo)

                    If codigo.Length > 255 Then
                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                    Else
                        gPartidaActiva.SetDataString(nombreCampo, codigo)
                    End If

                Case "cc3"
                    codigo = valor
                    FlexGrid.SetData(row_actual, col_actual, codigo)

                    If codigo.Length > 255 Then
                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                    Else
                        gPartidaActiva.SetDataString(nombreCampo, codigo)
                    End If

                Case "cc4"
                    codigo = valor
                    FlexGrid.SetData(row_actual, col_actual, codigo)

                    If codigo.Length > 255 Then
                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                    Else
                        gPartidaActiva.SetDataString(nombreCampo, codigo)
                    End If

                Case "condiciones"
                    ' error_en_expresion is a shared flag that the evaluator sets. It is cleared
                    ' first so a failure from an earlier expression is not reported here.
                    error_en_expresion = False
                    codigo = DarFormatoCondiciones(valor)
                    FlexGrid.SetData(row_actual, col_actual, codigo)

                    If codigo.Length > 255 Then

                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
			Else
                        ' The formatted condition is stored before it is checked, so an invalid
                        ' condition is kept and only a warning is shown. Evaluation runs with the
                        ' arguments 100 and 1, and an empty condition is not evaluated.
                        gPartidaActiva.SetDataString("condiciones", codigo)

                        ' *** Compruebo si no hay errores en la expresión
                        If codigo <> "" Then
                            EvaluarExpresionBooleana(codigo, 100, 1)
                            If error_en_expresion = True Then
                                MessageBox.Show("La condición introducida no es válida.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        End If
                    End If

                Case "formula"
                    error_en_expresion = False
                    codigo = DarFormatoFormula(valor)
                    FlexGrid.SetData(row_actual, col_actual, codigo)

                    If codigo.Length > 255 Then

                        MessageBox.Show("El texto introducido es demasiado largo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                    Else
                        ' Formulas of 0 or 1 character are not evaluated. A leading "#" is removed
                        ' before evaluation. A formula starting with a double quote jumps past
                        ' evaluation and is stored as it is.
                        If codigo.Length > 1 Then
                            If codigo.StartsWith("#") Then
                                EvaluarExpresionFormula(codigo.Substring(1), 100, 1)
                            ElseIf codigo.StartsWith("""") Then
                                GoTo skip
                            Else
                                EvaluarExpresionFormula(codigo, 100, 1)
                            End If
				End If
				
skip:
                        ' As with conditions, the formula is stored whether or not evaluation set
                        ' the error flag; the message is only a warning.
                        gPartidaActiva.SetDataString("formula", codigo)
                        ' *** Compruebo si no hay errores en la expresión
                        If error_en_expresion = True Then
                            MessageBox.Show("La fórmula introducida no es válida.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If

                Case "aps"
                    ' The aps column cannot be edited: the old value is restored and the method
                    ' exits without the hecho redraw.
                    FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                    Exit Sub

                Case "porcentaje"
                    If gConceptoActivo.esCapitulo Then
                        MessageBox.Show("No puede modificar el porcentaje de un capítulo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        FlexGrid.SetData(row_actual, nombreCampo, texto_anterior)
                        Exit Sub
                    End If
                    Dim porcentaje As Decimal
                    ' Spaces and the percent sign are removed, so "25 %" reads as 25. The
                    ' certified quantity becomes that share of the measured quantity, rounded to
                    ' decDS decimals: with cant_real 200 it is 50.
                    porcentaje = TDec(Replace(Replace(valor, " ", ""), "%", ""))
                    Dim real As Decimal, certificado As Decimal, cantidad As Decimal, origen As Integer
                    real = gPartidaActiva.GetDataDecimal("cant_real")
                    cantidad = RoundDec(((real * porcentaje) / 100), decDS)
                    certificado = gPartidaActiva.GetDataDecimal("cant_cert")
                    origen = gPartidaActiva.GetDataInteger("modificado")

                    ' Nothing changes when the computed amount already equals the certified one.
                    ' Otherwise the session certification warning may be shown, and the new total
                    ' is set before the lines are adjusted.
                    If certificado <> cantidad Then
                        If num_cert > 0 And Not sesion_certificada Then

                            If (MessageBox.Show(pmt.textoAdvertenciaCertificar(), "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel) Then
                                GoTo hecho
                            End If
                            sesion_certificada = True
                        End If


                        gPartidaActiva.SetDataCantidad("cant_cert", cantidad)

                        Dim lr As clsLineasCertificacion = gPartidaActiva.LineasCertificacion()
                        If lr.numeroLineas() = 0 And Not certificado = 0 Then
                            idLineaC = pmt.CrearNuevaLineaC(id_linea_actual, 1)
                            Dim lrc As clsLineaC = pmt.LineaC(idLineaC)
				    lrc.SetDataDecimal("longitud", certificado)
                            lrc.SetDataDecimal("parcial", certificado)
                            lrc.SetDataInteger("modificado", origen)
                            idLineaC = pmt.CrearNuevaLineaC(id_linea_actual, 2)
                            lrc = pmt.LineaC(idLineaC)
                            lrc.SetDataDecimal("longitud", cantidad - certificado)
                            lrc.SetDataDecimal("parcial", cantidad - certificado)
                            lrc.SetDataInteger("modificado", num_cert)
                        Else
                            idLineaC = pmt.CrearNuevaLineaC(id_linea_actual, lr.numeroLineas + 1)
                            Dim lrc As clsLineaC = pmt.LineaC(idLineaC)
                            lrc.SetDataDecimal("longitud", cantidad - certificado)
                            lrc.SetDataDecimal("parcial", cantidad - certificado)
                            lrc.SetDataInteger("modificado", num_cert)
                        End If

                    End If
			End Select
' Common exit for refused or finished edits. Redrawing the partida puts any rejected cell back to
' the model's value.
hecho:
	    Call ActualizarPartidaActiva()

	    ' A code change can switch the concept on the row, so each dependent grid that is open is
	    ' reloaded: decomposition, measurement lines and certification lines.
	    If nombreCampo = "codigo" Then
                If isOpen("frmGrid2") Then
                    ActualizarDescomposicion()
                End If
                If isOpen("frmGridM") Then
                    ActualizarLineasMedicion()
                End If
                If isOpen("frmGridC") Then
                    ActualizarLineasCertificacion()
                End If
            End If
	
            ' Focus goes back to the grid and then to the form so editing can continue after any
            ' message boxes.
            FlexGrid.Refresh()
            FlexGrid.Focus()
            Focus()
		End If
		
    End Sub
	
End Class
