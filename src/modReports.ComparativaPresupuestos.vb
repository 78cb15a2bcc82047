' Builds the comparative budget listing: the open budget A (pmt) is set against B and, when a path
' for C is set, against C. The rows are written into a fresh Jet report database and then shown
' through CargarVistaPrevia("CP"). CargarListado_ComparativaPresupuestos drives the run: it reads
' the registry settings, opens B and C, and calls CrearInformeBase_ComparativaPresupuestos to
' create the tables. It then writes the header row and, for each chapter, inserts a Capitulos row
' and calls the recursive CargarPartidasListado_ComparativaPresupuestos to fill PartidasCapitulos.
' Everything shares module state (pmt, pmtB, pmtC, rutaC, tipoA/B/C, tipo_seleccion, informe_cnn),
' so informe_cnn must be open and B and C loaded before the recursion runs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Module modReports
	
	''' <summary>
	''' Recursive: lists the children of chapter capitulo_hijo at depth prof, first from A, then
	''' (unless only selected items are wanted) the B and C children that no row of this top-level
	''' chapter has yet. capitulo_padre is passed unchanged down the recursion, so every row of a
	''' top-level chapter carries its code in the capitulo column. id and sub_id are ByRef so
	''' numbering continues across levels.
	''' </summary>
	Private Sub CargarPartidasListado_ComparativaPresupuestos(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long)
		
		' Declared once per call, so these amounts keep their last value from one child to the
		' next within this call; a nested call has its own copies.
		Dim PartidaA_imp, PartidaB_imp, PartidaC_imp As Decimal
		
		' Stays 0 when the budget has no concept with this code, and is then used as the parent
		' index in the B and C lookups below.
		Dim pmtA_idx_conc As Long = 0
		Dim pmtB_idx_conc As Long = 0
		Dim pmtC_idx_conc As Long = 0
		
		Dim concA As clsConcepto = Nothing
		Dim concB As clsConcepto = Nothing
		Dim concC As clsConcepto = Nothing
		
		Dim existe_concepto_A As Boolean = pmt.ExisteConcepto(capitulo_hijo)
		If existe_concepto_A Then
			concA = pmt.Concepto(capitulo_hijo)
			pmtA_idx_conc = concA.GetDataLong("idx")
		End If
		
		Dim existe_concepto_B As Boolean = pmtB.ExisteConcepto(capitulo_hijo)
		If existe_concepto_B Then
			concB = pmtB.Concepto(capitulo_hijo)
			pmtB_idx_conc = concB.GetDataLong("idx")
		End If
		
		Dim existe_concepto_C As Boolean
		' pmtC is only loaded when rutaC is set, so every use of pmtC here sits behind this test.
		If rutaC <> "" Then
			existe_concepto_C = pmtC.ExisteConcepto(capitulo_hijo)
			If existe_concepto_C Then
				concC = pmtC.Concepto(capitulo_hijo)
				pmtC_idx_conc = concC.GetDataLong("idx")
			End If
		End If
		
		Dim i, pos_concA As Integer
		
		Dim concepto_hijo As String
		Dim descomposicion As clsDescomposicion
		Dim partidaA As clsPartida
		Dim partidaB As clsPartida
		Dim partidaC As clsPartida
		Dim sql_b As String
		Dim cmd_b As OleDb.OleDbCommand
		Dim ConceptoPartida As clsConcepto
		
		If pmt.ExisteConcepto(capitulo_hijo) Then
			concA = pmt.Concepto(capitulo_hijo)
			pmtA_idx_conc = concA.GetDataLong("idx")
			
			descomposicion = concA.Descomposicion
			' Walks A's breakdown of this chapter in data_view order; a chapter with no children
			' writes nothing in this pass.
			For i = 0 To descomposicion.numeroHijos - 1
				
				' The breakdown row's idx is a partida index; its "hijo" field is the index of the
				' child concept, whose code identifies the child across budgets.
				Dim pmtA_pos_partidaHija As Long = CLng(descomposicion.data_view.Item(i)("idx"))
				Dim pmtA_idx_conc_part_hija As Long
				
				partidaA = pmt.Partida(pmtA_pos_partidaHija)
				pmtA_idx_conc_part_hija = partidaA.GetDataLong("hijo") 'concepto de la partida hija
				
				ConceptoPartida = pmt.Concepto(pmtA_idx_conc_part_hija) 'partidá como concepto
				
				concepto_hijo = ConceptoPartida.GetDataCodigo '.codigo
				
				' Children with an empty code are skipped and consume no id.
				If concepto_hijo <> "" Then
					
					' Progress text as "chapter.child".
					frmMain.txtInfo.Text = capitulo_hijo & "." & concepto_hijo

					If ConceptoPartida.esCapitulo Then
						
						Dim orig As String = ConceptoPartida.GetDataTextoCorto '.resumen
						
						
						' Parte A
						Dim tipoA_ As String = tipoA
						' The amount column follows the measure type chosen for A; a value other
						' than TIPO, REAL or CERT matches no branch and leaves PartidaA_imp as it
						' was.
						If tipoA_ = "TIPO" Then
							PartidaA_imp = partidaA.GetDataDecimal("imp_tipo")
						ElseIf tipoA_ = "REAL" Then 
							PartidaA_imp = partidaA.GetDataDecimal("imp_real")
						ElseIf tipoA_ = "CERT" Then 
							PartidaA_imp = partidaA.GetDataDecimal("imp_cert")
						End If
						
						' Parte B
						If pmtB.ExisteConcepto(concepto_hijo) Then
							
							Dim idx_conc_pmtB As Long = pmtB.Concepto(concepto_hijo).GetDataLong("idx")
							
							' Looks for B's breakdown line joining the same parent and child. If B
							' holds the child under another parent, or lacks this chapter, no line
							' is found and the B amount is 0.
							Dim sql_con As String = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtB_idx_conc & " AND [hijo]=" & idx_conc_pmtB
							Dim cmd_con As New OleDb.OleDbCommand(sql_con, pmtB.cnn)
							' ExecuteScalar gives Nothing when no line matches; the If substitutes
							' 0 before TLng, so only a positive index reads an amount.
							Dim idx_partida As Long = TLng(If(cmd_con.ExecuteScalar, 0).ToString)
							If idx_partida > 0 Then
								
								Dim partidaEnB As clsPartida = pmtB.Partida(idx_partida)
								
								Dim tipoB_ As String = tipoB
								If tipoB_ = "TIPO" Then
									PartidaB_imp = partidaEnB.GetDataDecimal("imp_tipo")
								ElseIf tipoB_ = "REAL" Then 
									PartidaB_imp = partidaEnB.GetDataDecimal("imp_real")
								ElseIf tipoB_ = "CERT" Then 
									PartidaB_imp = partidaEnB.GetDataDecimal("imp_cert")
								End If
								
							Else
								PartidaB_imp = 0
							End If
							
						Else
							PartidaB_imp = 0
						End If
						
						' Parte C
						If rutaC <> "" Then
							If pmtC.ExisteConcepto(concepto_hijo) Then
								
								Dim idx_conc_pmtC As Long = pmtC.Concepto(concepto_hijo).GetDataLong("idx")
								
								Dim sql_con As String = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtC_idx_conc & " AND [hijo]=" & idx_conc_pmtC
								Dim cmd_con As New OleDb.OleDbCommand(sql_con, pmtC.cnn)
								Dim idx_partida As Long = TLng(If(cmd_con.ExecuteScalar, 0).ToString)
								If idx_partida > 0 Then
									
									Dim partidaEnC As clsPartida = pmtC.Partida(idx_partida)
									
									Dim tipoC_ As String = tipoC
									If tipoC_ = "TIPO" Then
										PartidaC_imp = partidaEnC.GetDataDecimal("imp_tipo")
									ElseIf tipoC_ = "REAL" Then 
										PartidaC_imp = partidaEnC.GetDataDecimal("imp_real")
									ElseIf tipoC_ = "CERT" Then 
										PartidaC_imp = partidaEnC.GetDataDecimal("imp_cert")
									End If
									
								Else
									PartidaC_imp = 0
								End If
							Else
								PartidaC_imp = 0
							End If
						Else
							PartidaC_imp = 0
						End If
						
						' Header row of a sub-chapter: ud 'tit' and no amounts. Its amounts go in
						' the matching 'tot' row written after the recursion, so the nested items
						' sit between the two.
						Dim sql_1 As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES('-', ?, ?, ?, True, 'tit', " & prof & ", " & id & ")"
						
						Dim cmd_1 As New OleDb.OleDbCommand(sql_1, informe_cnn)
						' The ? markers are positional in OleDb, so these parameters must be added
						' in the order capitulo, partida, textocorto; If turns a Nothing string
						' into an empty one.
						cmd_1.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
						cmd_1.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
						cmd_1.Parameters.AddWithValue("@textocorto", If(orig, ""))
						cmd_1.ExecuteNonQuery()
						
						' id is UNIQUE in PartidasCapitulos, so the header takes one id and the
						' recursion continues from the next. Example: header at 10001, nested rows
						' from 10002, total at whatever id the recursion leaves.
						id += 1
						
						' The child code becomes the chapter to expand, at one level deeper, while
						' the top-level code stays in capitulo_padre.
						CargarPartidasListado_ComparativaPresupuestos(capitulo_padre, concepto_hijo, pos_cap_padre, sub_id, prof + 1, id)
						
						' Amounts are embedded in the SQL as quoted text, while the text fields go
						' in as parameters.
						Dim sql As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importeA, importeB, importeC, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & PartidaA_imp & "', '" & PartidaB_imp & "', '" & PartidaC_imp & "', True, 'tot', " & prof & ", " & id & ")"
						
						Dim cmd As New OleDb.OleDbCommand(sql, informe_cnn)
						cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
						cmd.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
						cmd.Parameters.AddWithValue("@textocorto", If(orig, ""))
						cmd.ExecuteNonQuery()
						
					Else
						' In SELECCION_PARTIDAS mode an item is added only when "<index>" of its A
						' partida appears in partidas_seleccionadas. It is passed its own position
						' instead of sub_id, and sub_id is not advanced.
						If tipo_seleccion = "SELECCION_PARTIDAS" Then
							If partidas_seleccionadas.Contains("<" & pmtA_pos_partidaHija & ">") Then
								pos_concA = partidaA.GetDataPosicion
								AgregarPartidaListado_ComparativaPresupuestosA(partidaA, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, pos_concA, prof, id)
							End If
						Else
							' In every other mode each item gets the running sub_id, which then
							' moves on by one.
							AgregarPartidaListado_ComparativaPresupuestosA(partidaA, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, sub_id, prof, id)
							sub_id += 1
						End If
					End If
					' Advances past the child's last row, whether it was a chapter or an item,
					' including an item filtered out above.
					id += 1
				End If
				
			Next
			
		End If
		
		' The B and C passes only run outside SELECCION_PARTIDAS mode.
		If tipo_seleccion <> "SELECCION_PARTIDAS" Then
			
			' Same test that set concB above, so concB is loaded here.
			If pmtB.ExisteConcepto(capitulo_hijo) Then
				
				' Rows added by this pass exist only in B (and maybe C), so their A amount is 0.
				PartidaA_imp = 0
				
				descomposicion = concB.Descomposicion
				For i = 0 To descomposicion.numeroHijos - 1
					
					Dim pmtB_pos_partidaHija As Long = CLng(descomposicion.data_view.Item(i)("idx"))
					Dim pmtB_idx_conc_part_hija As Long
					
					partidaB = pmtB.Partida(pmtB_pos_partidaHija)
					pmtB_idx_conc_part_hija = partidaB.GetDataLong("hijo") 'concepto de la partida hija
					
					ConceptoPartida = pmtB.Concepto(pmtB_idx_conc_part_hija) 'partidá como concepto
					
					concepto_hijo = ConceptoPartida.GetDataCodigo '.codigo
					
					If concepto_hijo <> "" Then
						
						'ver si la partida esta en A
						sql_b = "SELECT COUNT(*) AS total FROM PartidasCapitulos WHERE [capitulo]=? AND [partida]=?"
						
						cmd_b = New OleDb.OleDbCommand(sql_b, informe_cnn)
						cmd_b.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
						cmd_b.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
						' A count of 0 means no earlier row under this top-level chapter uses this
						' code, from A or from B.
						If CInt(cmd_b.ExecuteScalar) = 0 Then '' no esta
							
							frmMain.txtInfo.Text = capitulo_hijo & "." & concepto_hijo

							If ConceptoPartida.esCapitulo Then
								
								Dim orig As String = ConceptoPartida.GetDataTextoCorto '.resumen
								
								
								' Parte B
								Dim tipoB_ As String = tipoB
								' The B amount comes straight from B's own partida, since this
								' child was found by walking B.
								If tipoB_ = "TIPO" Then
									PartidaB_imp = partidaB.GetDataDecimal("imp_tipo")
								ElseIf tipoB_ = "REAL" Then 
									PartidaB_imp = partidaB.GetDataDecimal("imp_real")
								ElseIf tipoB_ = "CERT" Then 
									PartidaB_imp = partidaB.GetDataDecimal("imp_cert")
								End If
								
								' Parte C
								If rutaC <> "" Then
									' C's line is looked up under C's index of the current
									' chapter, as in the A pass.
									If pmtC.ExisteConcepto(concepto_hijo) Then
										
										Dim idx_conc_pmtC As Long = pmtC.Concepto(concepto_hijo).GetDataLong("idx")
										
										Dim sql_con As String = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtC_idx_conc & " AND [hijo]=" & idx_conc_pmtC
										Dim cmd_con As New OleDb.OleDbCommand(sql_con, pmtC.cnn)
										Dim idx_partida As Long = TLng(If(cmd_con.ExecuteScalar, 0).ToString)
										If idx_partida > 0 Then
											
											Dim partidaEnC As clsPartida = pmtC.Partida(idx_partida)
											
											Dim tipoC_ As String = tipoC
											If tipoC_ = "TIPO" Then
												PartidaC_imp = partidaEnC.GetDataDecimal("imp_tipo")
											ElseIf tipoC_ = "REAL" Then 
												PartidaC_imp = partidaEnC.GetDataDecimal("imp_real")
											ElseIf tipoC_ = "CERT" Then 
												PartidaC_imp = partidaEnC.GetDataDecimal("imp_cert")
											End If
											
										Else
											PartidaC_imp = 0
										End If
									Else
										PartidaC_imp = 0
									End If
								Else
									PartidaC_imp = 0
								End If
								
								' Same header, recursion and total sequence as in the A pass, with
								' the A amount fixed at 0.
								Dim sql_1 As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES('-', ?, ?, ?, True, 'tit', " & prof & ", " & id & ")"
								
								Dim cmd_1 As New OleDb.OleDbCommand(sql_1, informe_cnn)
								cmd_1.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
								cmd_1.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
								cmd_1.Parameters.AddWithValue("@textocorto", If(orig, ""))
								cmd_1.ExecuteNonQuery()
								
								id += 1
								
								' The nested call repeats the A, B and C passes for this
								' sub-chapter, but A has no such concept there, so its B and C
								' passes supply the rows.
								CargarPartidasListado_ComparativaPresupuestos(capitulo_padre, concepto_hijo, pos_cap_padre, sub_id, prof + 1, id)
								
								Dim sql As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importeA, importeB, importeC, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & PartidaA_imp & "', '" & PartidaB_imp & "', '" & PartidaC_imp & "', True, 'tot', " & prof & ", " & id & ")"
								
								Dim cmd As New OleDb.OleDbCommand(sql, informe_cnn)
								cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
								cmd.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
								cmd.Parameters.AddWithValue("@textocorto", If(orig, ""))
								cmd.ExecuteNonQuery()
								
							Else
								' Item present in B but not yet listed; sub_id advances as in the
								' A pass.
								AgregarPartidaListado_ComparativaPresupuestosB(partidaB, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, sub_id, prof, id)
								sub_id += 1
							End If
							' Only advances when a row was written, since B children already
							' listed take no id.
							id += 1
							
						End If
						
					End If
				Next
				
			End If
			
			If rutaC <> "" Then
				' Same test that set concC above, so concC is loaded here.
				If pmtC.ExisteConcepto(capitulo_hijo) Then
					
					' Rows added by this pass exist only in C, so both the A and B amounts are 0.
					PartidaA_imp = 0
					PartidaB_imp = 0
					
					descomposicion = concC.Descomposicion
					For i = 0 To descomposicion.numeroHijos - 1
						
						Dim pmtC_pos_partidaHija As Long = CLng(descomposicion.data_view.Item(i)("idx"))
						Dim pmtC_idx_conc_part_hija As Long
						
						partidaC = pmtC.Partida(pmtC_pos_partidaHija)
						pmtC_idx_conc_part_hija = partidaC.GetDataLong("hijo") 'concepto de la partida hija
						
						ConceptoPartida = pmtC.Concepto(pmtC_idx_conc_part_hija) 'partidá como concepto
						
						concepto_hijo = ConceptoPartida.GetDataCodigo '.codigo
						
						If concepto_hijo <> "" Then
							
							'ver si la partida ya esta en el listado
							sql_b = "SELECT COUNT(*) AS total FROM PartidasCapitulos WHERE [capitulo]=? AND [partida]=?"
							
							cmd_b = New OleDb.OleDbCommand(sql_b, informe_cnn)
							cmd_b.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
							cmd_b.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
							' Zero means neither the A pass nor the B pass wrote this code under
							' the current top-level chapter.
							If CInt(cmd_b.ExecuteScalar) = 0 Then '' no esta
								
								frmMain.txtInfo.Text = capitulo_hijo & "." & concepto_hijo

								If ConceptoPartida.esCapitulo Then
									
									Dim orig As String = ConceptoPartida.GetDataTextoCorto '.resumen
									
									
									' Parte C
									Dim tipoC_ As String = tipoC
									' The C amount is read from C's own partida found by this
									' walk.
									If tipoC_ = "TIPO" Then
										PartidaC_imp = partidaC.GetDataDecimal("imp_tipo")
									ElseIf tipoC_ = "REAL" Then 
										PartidaC_imp = partidaC.GetDataDecimal("imp_real")
									ElseIf tipoC_ = "CERT" Then 
										PartidaC_imp = partidaC.GetDataDecimal("imp_cert")
									End If
									
									Dim sql_1 As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES('-', ?, ?, ?, True, 'tit', " & prof & ", " & id & ")"
									
									Dim cmd_1 As New OleDb.OleDbCommand(sql_1, informe_cnn)
									cmd_1.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
									cmd_1.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
									cmd_1.Parameters.AddWithValue("@textocorto", If(orig, ""))
									cmd_1.ExecuteNonQuery()
									
									id += 1
									
									CargarPartidasListado_ComparativaPresupuestos(capitulo_padre, concepto_hijo, pos_cap_padre, sub_id, prof + 1, id)
									
									Dim sql As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importeA, importeB, importeC, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & PartidaA_imp & "', '" & PartidaB_imp & "', '" & PartidaC_imp & "', True, 'tot', " & prof & ", " & id & ")"
									
									Dim cmd As New OleDb.OleDbCommand(sql, informe_cnn)
									cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
									cmd.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
									cmd.Parameters.AddWithValue("@textocorto", If(orig, ""))
									cmd.ExecuteNonQuery()
									
								Else
									' Item found only in C; numbered with sub_id like the others.
									AgregarPartidaListado_ComparativaPresupuestosC(partidaC, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, sub_id, prof, id)
									sub_id += 1
								End If
								
								' As in the B pass, ids are only spent on rows actually written.
								id += 1
							End If
						End If
					Next
					
				End If
			End If
		End If
		
	End Sub
	
	
	''' <summary>
	''' Listing CP: the budget open (A) against the budgets B and C chosen in frmReportCPCT, chapter
	''' by chapter, each with the amounts of its measure type (tipoA/B/C: REAL, TIPO or CERT). The
	''' chapters are A's as selected; with TODO, chapters found only in B or C follow them.
	''' </summary>
	Public Sub CargarListado_ComparativaPresupuestos()
		Try
			' The progress bar and wait cursor are undone both on success and in the Catch block.
			frmMain.ActivarBarraProgreso()
			frmMain.Cursor = Cursors.WaitCursor
		
			' rutaB and rutaC hold the paths of the budgets to compare; an empty rutaC means the
			' report has no C column.
			rutaB = GetSetting("NORNEDOR", "Variables", "rutaB", "")
			rutaC = GetSetting("NORNEDOR", "Variables", "rutaC", "")
			tipoA = GetSetting("NORNEDOR", "Variables", "tipoA", "REAL")
			tipoB = GetSetting("NORNEDOR", "Variables", "tipoB", "REAL")
			tipoC = GetSetting("NORNEDOR", "Variables", "tipoC", "REAL")
			pmtB = New clsPMTv8(rutaB, rutaB)
			' pmtC is only reloaded when rutaC is set; otherwise it keeps whatever it held, and
			' the code below tests rutaC before every use.
			If rutaC <> "" Then pmtC = New clsPMTv8(rutaC, rutaC)
		
			' The header texts are cut to 100 characters to fit the TEXT(100) columns of
			' otrosDatos.
			cabecera1 = TLeft(pmt.GetOtrosDatos("cab1", ""), 100)
			cabecera2 = TLeft(pmt.GetOtrosDatos("cab2", ""), 100)
			fecha = pmt.GetOtrosDatos("fecha", "")
			numero_pagina = CInt(pmt.GetOtrosDatos("pagina", "1"))
			' Only a stored "SI" turns this on; any other value, or none, leaves it off.
			indices_por_codigo = pmt.GetOtrosDatos("con_indicesCap", "NO") = "SI"
			con_logo = GetSetting("NORNEDOR", "Variables", "con_logo13", "SI") = "SI"
			partidas_seleccionadas = ""
		
			' Must come before any insert: it creates the report tables and opens informe_cnn.
			CrearInformeBase_ComparativaPresupuestos()
		
			' Same logo lookup as the other listings.
			ruta_logo = ""
			If con_logo Then
				' The logo path tries the shared image when imgLogoAll is "SI", otherwise the
				' budget's own image. It then falls back to the named image in the "0" folder of
				' the budget's attachments, and finally to no logo.
				If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then ruta_logo = GetSetting("NORNEDOR", "Variables", "imagenLogo", "") Else ruta_logo = pmt.GetOtrosDatos("imagenLogo", "")
				If Not ExisteArchivo(ruta_logo) Then ruta_logo = pmt.rutaAdjuntos & "\0\" & pmt.GetOtrosDatos("nombreImagenLogo", "")
				If Not ExisteArchivo(ruta_logo) Then ruta_logo = ""
			End If
			' Keeps the fixed temporary logo file in step with ruta_logo: it is deleted when no
			' logo was found, otherwise copied from ruta_logo.
			If ruta_logo = "" Then EliminarArchivo("C:\DALRODEX\NORNEDOR\Temp\logo.jpg") Else CopiarArchivo(ruta_logo, "C:\DALRODEX\NORNEDOR\Temp\logo.jpg")
		
			' numListado is fixed at 13; the eight parameters below must follow the order of the ?
			' markers.
			Dim cmd As New OleDb.OleDbCommand("INSERT INTO otrosDatos(numListado, nombrePresupuesto, cab1, tituloA, cab2, fecha, pagina, tituloB, tituloC) VALUES(13, ?, ?, ?, ?, ?, ?, ?, ?)", informe_cnn)
			cmd.Parameters.AddWithValue("@nombrePresupuesto", TLeft(pmt.GetOtrosDatos("NombreCabecera", pmt.titulo), 100))
			cmd.Parameters.AddWithValue("@cab1", cabecera1)
			cmd.Parameters.AddWithValue("@tituloA", TLeft(GetSetting("NORNEDOR", "Variables", "tituloA", ""), 100))
			cmd.Parameters.AddWithValue("@cab2", cabecera2)
			cmd.Parameters.AddWithValue("@fecha", fecha)
			cmd.Parameters.AddWithValue("@pagina", numero_pagina)
			cmd.Parameters.AddWithValue("@tituloB", TLeft(GetSetting("NORNEDOR", "Variables", "tituloB", ""), 100))
			cmd.Parameters.AddWithValue("@tituloC", TLeft(GetSetting("NORNEDOR", "Variables", "tituloC", ""), 100))
			cmd.ExecuteNonQuery()
		
			' The chapters of A as selected in the dialog, as CargarListado_ComparativaTextos does.
			Dim sql As String = "SELECT idx FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion"
			' INTERVALO keeps A's top-level lines whose posicion lies between capitulo_inicial and
			' capitulo_final inclusive.
			If tipo_seleccion = "INTERVALO" Then
				sql = "SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [posicion]>=" & capitulo_inicial & " AND [posicion]<=" & capitulo_final & " ORDER BY posicion"
			ElseIf tipo_seleccion.StartsWith("SELECCION") Then
				' Starts from False and ORs in each selected grid row with idx > 0, so when no row
				' is selected the WHERE stays False and the list is empty.
				sql = "SELECT idx FROM Descomposiciones WHERE (False"
				' Only grid rows from 2 up to the second-to-last are read.
				For fila As Integer = 2 To frmGrid1.FlexGrid.Rows.Count - 2
					If CLng(frmGrid1.FlexGrid.GetData(fila, "idx")) > 0 And frmGrid1.FlexGrid.Rows(fila).Selected Then sql &= " OR ([idx]=" & CLng(frmGrid1.FlexGrid.GetData(fila, "idx")) & ")"
				Next
				sql &= ") ORDER BY posicion"
			End If
			Dim ds As New DataSet
			Dim da As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand(sql, pmt.cnn))
			da.Fill(ds, "Capitulos")
			Dim capitulos As New List(Of String)
			For Each fila As DataRow In ds.Tables("Capitulos").Rows
				' Turns each top-level line index into its chapter code via partida, then child
				' concept.
				capitulos.Add(pmt.Concepto(pmt.Partida(CLng(fila("idx"))).GetDataLong("hijo")).GetDataCodigo)
			Next
			If tipo_seleccion = "TODO" Then
				For Each otro As clsPMTv8 In If(rutaC <> "", New clsPMTv8() {pmtB, pmtC}, New clsPMTv8() {pmtB})
					For Each cap As String In CodigosCapitulos_ComparativaPresupuestos(otro)
						If Not capitulos.Contains(cap) Then capitulos.Add(cap)
					Next
				Next
			End If
		
			frmMain.IniciarBarraProgreso(capitulos.Count)
			For i As Integer = 0 To capitulos.Count - 1
				frmMain.AsignarPorcentajeProgreso(i)
				Dim codigo As String = capitulos(i)
				Dim nombre As String = ""
				' The chapter name is the short text from the first of A, B, C that has the code,
				' so A's text wins. pmtC counts only when rutaC is set, which keeps a budget from
				' an earlier run out.
				For Each p As clsPMTv8 In New clsPMTv8() {pmt, pmtB, pmtC}
					If nombre = "" AndAlso p IsNot Nothing AndAlso (p Is pmt OrElse p Is pmtB OrElse rutaC <> "") AndAlso p.ExisteConcepto(codigo) Then nombre = p.Concepto(codigo).GetDataTextoCorto
				Next
				cmd = New OleDb.OleDbCommand("INSERT INTO Capitulos(codigo, nombre, importeA, importeB, importeC, id) VALUES(?, ?, ?, ?, ?, ?)", informe_cnn)
				cmd.Parameters.AddWithValue("@codigo", codigo)
				cmd.Parameters.AddWithValue("@nombre", TLeft(nombre, 100))
				' Chapter totals come from each budget's own top-level line and measure type, and
				' are 0 where the chapter is missing; C is 0 when there is no C.
				cmd.Parameters.AddWithValue("@importeA", ImporteCapitulo_ComparativaPresupuestos(pmt, codigo, tipoA))
				cmd.Parameters.AddWithValue("@importeB", ImporteCapitulo_ComparativaPresupuestos(pmtB, codigo, tipoB))
				cmd.Parameters.AddWithValue("@importeC", If(rutaC <> "", ImporteCapitulo_ComparativaPresupuestos(pmtC, codigo, tipoC), 0D))
				' id gives the display order of the chapters, starting at 1.
				cmd.Parameters.AddWithValue("@id", i + 1)
				cmd.ExecuteNonQuery()
			
				' Each chapter gets its own id block, as in CargarListado_Comparativo.
				Dim id As Long = (i + 1) * 10000 + 1
				' With the block above, chapter i = 2 starts at id 30001; blocks stay apart only
				' while one chapter writes fewer than 10000 rows. sub_id restarts at 1 for each
				' chapter.
				Dim sub_id As Integer = 1
				' The top-level code is passed both as capitulo_padre and as the chapter to
				' expand, at depth 1.
				CargarPartidasListado_ComparativaPresupuestos(codigo, codigo, i + 1, sub_id, 1, id)
				' Lets the window repaint the progress between chapters.
				System.Windows.Forms.Application.DoEvents()
			Next
			frmMain.txtInfo.Text = ""
		
			' Both preference tables get the same row except con_numero_pagina, which is true only
			' in Preferencias.
			For Each tabla As String In New String() {"Preferencias", "PreferenciasSP"}
				cmd = New OleDb.OleDbCommand("INSERT INTO " & tabla & "(con_presupuestoC, con_columna1, con_columna2, con_porcentajes, diferencia1, diferencia2, con_logo, con_numero_pagina) VALUES(?, ?, ?, ?, ?, ?, ?, ?)", informe_cnn)
				cmd.Parameters.AddWithValue("@con_presupuestoC", rutaC <> "")
				cmd.Parameters.AddWithValue("@con_columna1", GetSetting("NORNEDOR", "Variables", "con_columna1", "SI") = "SI")
				cmd.Parameters.AddWithValue("@con_columna2", GetSetting("NORNEDOR", "Variables", "con_columna2", "NO") = "SI")
				cmd.Parameters.AddWithValue("@con_porcentajes", GetSetting("NORNEDOR", "Variables", "con_porcentajes13", "SI") = "SI")
				' The defaults "A-B" and "C-A" fit the TEXT(3) columns these values go into.
				cmd.Parameters.AddWithValue("@diferencia1", GetSetting("NORNEDOR", "Variables", "diferencia1", "A-B"))
				cmd.Parameters.AddWithValue("@diferencia2", GetSetting("NORNEDOR", "Variables", "diferencia2", "C-A"))
				cmd.Parameters.AddWithValue("@con_logo", con_logo)
				cmd.Parameters.AddWithValue("@con_numero_pagina", tabla = "Preferencias")
				cmd.ExecuteNonQuery()
			Next
		
			' The DataSet holds all five tables by name for the preview opened below.
			informe_ds = New DataSet
			For Each tabla As String In New String() {"Capitulos", "otrosDatos", "PartidasCapitulos", "Preferencias", "PreferenciasSP"}
				da = New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT * FROM " & tabla, informe_cnn))
				da.Fill(informe_ds, tabla)
			Next
		
			' B and C are only closed on this path; the Catch block leaves them as they are.
			pmtB.Cerrar()
			If rutaC <> "" Then pmtC.Cerrar()
			frmMain.DesactivarBarraProgreso()
			CargarVistaPrevia("CP")
			frmMain.Cursor = Cursors.Default
		Catch ex As Exception
			' Any failure in the run lands here: the UI is reset, the user gets a generic message
			' and the exception text goes to the log.
			frmMain.DesactivarBarraProgreso()
			frmMain.Cursor = Cursors.Default
			MessageBox.Show("Se produjo un error al cargar el listado. Consulte al servicio técnico.")
			AddLog("modReports.CargarListado_ComparativaPresupuestos: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Codes of the top-level chapters of a budget, in order.
	''' </summary>
	Private Function CodigosCapitulos_ComparativaPresupuestos(ByVal p As clsPMTv8) As List(Of String)
		' Reads the hijo column directly, which is already a concept index, so no partida lookup
		' is needed as in the A chapter list.
		Dim codigos As New List(Of String)
		Dim ds As New DataSet
		Dim da As New OleDb.OleDbDataAdapter(New OleDb.OleDbCommand("SELECT hijo FROM Descomposiciones WHERE [padre]=0 ORDER BY posicion", p.cnn))
		da.Fill(ds, "Capitulos")
		For Each fila As DataRow In ds.Tables("Capitulos").Rows
			codigos.Add(p.Concepto(CLng(fila("hijo"))).GetDataCodigo)
		Next
		Return codigos
	End Function

	''' <summary>
	''' Amount of a top-level chapter in a budget for a measure type; 0 when it lacks the chapter.
	''' </summary>
	Private Function ImporteCapitulo_ComparativaPresupuestos(ByVal p As clsPMTv8, ByVal codigo As String, ByVal tipo As String) As Decimal
		' A code the budget lacks gives 0 without querying.
		If Not p.ExisteConcepto(codigo) Then Return 0
		' padre = 0 limits the match to a top-level line. A code that exists only nested inside
		' another chapter finds no row and gives 0.
		Dim cmd As New OleDb.OleDbCommand("SELECT idx FROM Descomposiciones WHERE [padre]=0 AND [hijo]=?", p.cnn)
		cmd.Parameters.AddWithValue("@hijo", p.Concepto(codigo).GetDataLong("idx"))
		' With no matching line the If substitutes an empty string before TLng; only a positive
		' index goes on to read an amount.
		Dim idx_partida As Long = TLng(If(cmd.ExecuteScalar, "").ToString)
		If idx_partida <= 0 Then Return 0
		Select Case tipo
			Case "TIPO" : Return p.Partida(idx_partida).GetDataDecimal("imp_tipo")
			Case "CERT" : Return p.Partida(idx_partida).GetDataDecimal("imp_cert")
			' Any type other than TIPO or CERT, REAL included, reads imp_real.
			Case Else : Return p.Partida(idx_partida).GetDataDecimal("imp_real")
		End Select
	End Function

	''' <summary>
	''' Creates the report database through CrearInformeBase, then opens informe_cnn on
	''' ruta_informe_base with the Jet 4.0 provider and creates the five tables. The other routines
	''' here write to those tables, so this must run first in each build.
	''' </summary>
	Public Sub CrearInformeBase_ComparativaPresupuestos()
		CrearInformeBase()
		
		informe_cnn = New OleDb.OleDbConnection
		informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
		informe_cnn.Open()
		
		' codigo is UNIQUE, so inserting the same chapter code twice would fail, which is why the
		' chapter list is deduplicated before insertion.
		Dim sql As String = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [importeA] DOUBLE, [importeB] DOUBLE, [importeC] DOUBLE, [id] LONG)"
		Dim cmd As New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' id is UNIQUE, which the running id numbering must respect; capitulo and partida allow 30
		' characters, textocorto 100.
		sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textoA] LONGTEXT, [textoB] LONGTEXT, [textoC] LONGTEXT, [cantidadA] DOUBLE, [cantidadB] DOUBLE, [cantidadC] DOUBLE, [precioA] DOUBLE, [precioB] DOUBLE, [precioC] DOUBLE, [importeA] DOUBLE, [importeB] DOUBLE, [importeC] DOUBLE, [esCap] LOGICAL, [prof] LONG, [id] LONG UNIQUE)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' Serves the COUNT lookups by capitulo and partida in the B and C passes.
		sql = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		sql = "CREATE TABLE Preferencias([con_presupuestoC] LOGICAL, [con_columna1] LOGICAL, [con_columna2] LOGICAL, [con_porcentajes] LOGICAL, [diferencia1] TEXT(3), [diferencia2] TEXT(3), [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' Same columns as Preferencias; the listing fills both with the same values apart from
		' con_numero_pagina.
		sql = "CREATE TABLE PreferenciasSP([con_presupuestoC] LOGICAL, [con_columna1] LOGICAL, [con_columna2] LOGICAL, [con_porcentajes] LOGICAL, [diferencia1] TEXT(3), [diferencia2] TEXT(3), [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' One row per run, filled with numListado 13 and the header texts truncated to 100
		' characters.
		sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [tituloA] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [tituloB] TEXT(100), [tituloC] TEXT(100))"
		
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
	End Sub
	
End Module
