Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Module modReports
	
	''' <summary>
	''' Lists the children of chapter capitulo_hijo from budget A, then from B and then from C,
	''' recursing into sub-chapters. id is shared by reference across the whole walk and must be
	''' unique per row, because PartidasCapitulos.id is UNIQUE. Every row keeps the top-level
	''' capitulo_padre, so the duplicate checks below span the whole top chapter.
	''' </summary>
	Private Sub CargarPartidasListado_ComparativaPresupuestos(ByVal capitulo_padre As String, ByVal capitulo_hijo As String, ByVal pos_cap_padre As Long, ByRef sub_id As Integer, ByVal prof As Integer, ByRef id As Long)
		
		Dim PartidaA_imp, PartidaB_imp, PartidaC_imp As Decimal
		
		Dim pmtA_idx_conc As Long = 0
		Dim pmtB_idx_conc As Long = 0
		Dim pmtC_idx_conc As Long = 0
		
		Dim concA As clsConcepto = Nothing
		Dim concB As clsConcepto = Nothing
		Dim concC As clsConcepto = Nothing
		
		' The parent chapter's idx in each budget stays 0 when that budget lacks the chapter. The
		' Descomposiciones lookups below then find no link.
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
		' An empty rutaC means only two budgets are compared, and pmtC is never consulted.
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
			For i = 0 To descomposicion.numeroHijos - 1
				
				Dim pmtA_pos_partidaHija As Long = CLng(descomposicion.data_view.Item(i)("idx"))
				Dim pmtA_idx_conc_part_hija As Long
				
				partidaA = pmt.Partida(pmtA_pos_partidaHija)
				pmtA_idx_conc_part_hija = partidaA.GetDataLong("hijo") 'concepto de la partida hija
				
				ConceptoPartida = pmt.Concepto(pmtA_idx_conc_part_hija) 'partidá como concepto
				
				concepto_hijo = ConceptoPartida.GetDataCodigo '.codigo
				
				' Children with an empty code are skipped and consume no id.
				If concepto_hijo <> "" Then
					
					frmMain.txtInfo.Text = capitulo_hijo & "." & concepto_hijo

					' A sub-chapter yields a 'tit' row, then its own children, then a 'tot' row
					' with the amounts. For example, with id=10 and two line items inside, the
					' title takes 10, the items take 11 and 12, the total takes 13, and id leaves
					' at 14.
					If ConceptoPartida.esCapitulo Then
						
						Dim orig As String = ConceptoPartida.GetDataTextoCorto '.resumen
						
						
						' Parte A
						Dim tipoA_ As String = tipoA
						' tipoA picks the amount column: TIPO reads imp_tipo, REAL reads imp_real
						' and CERT reads imp_cert.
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
							
							' B's amount comes from B's own link between the same parent and child
							' chapters, not from A's partida.
							Dim sql_con As String = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtB_idx_conc & " AND [hijo]=" & idx_conc_pmtB
							Dim cmd_con As New OleDb.OleDbCommand(sql_con, pmtB.cnn)
							Dim idx_partida As Long = TLng(cmd_con.ExecuteScalar.ToString)
							' A non-positive index is treated as the link being absent, so B
							' contributes 0.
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
								Dim idx_partida As Long = TLng(cmd_con.ExecuteScalar.ToString)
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
						
						Dim sql_1 As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, esCap, ud, prof, id) VALUES('-', ?, ?, ?, True, 'tit', " & prof & ", " & id & ")"
						
						Dim cmd_1 As New OleDb.OleDbCommand(sql_1, informe_cnn)
						cmd_1.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
						cmd_1.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
						cmd_1.Parameters.AddWithValue("@textocorto", If(orig, ""))
						cmd_1.ExecuteNonQuery()
						
						id += 1
						
						' The recursion keeps capitulo_padre and pos_cap_padre, adds one to prof,
						' and advances id past every row it writes.
						CargarPartidasListado_ComparativaPresupuestos(capitulo_padre, concepto_hijo, pos_cap_padre, sub_id, prof + 1, id)
						
						Dim sql As String = "INSERT INTO PartidasCapitulos(idCap, capitulo, partida, textocorto, importeA, importeB, importeC, esCap, ud, prof, id) VALUES('-', ?, ?, ?, '" & PartidaA_imp & "', '" & PartidaB_imp & "', '" & PartidaC_imp & "', True, 'tot', " & prof & ", " & id & ")"
						
						Dim cmd As New OleDb.OleDbCommand(sql, informe_cnn)
						cmd.Parameters.AddWithValue("@capitulo", If(capitulo_padre, ""))
						cmd.Parameters.AddWithValue("@partida", If(concepto_hijo, ""))
						cmd.Parameters.AddWithValue("@textocorto", If(orig, ""))
						cmd.ExecuteNonQuery()
						
					Else
						' In selection mode only A's items whose position appears as "<n>" in
						' partidas_seleccionadas are listed. They use their own position instead
						' of sub_id, and the B and C passes below are skipped.
						If tipo_seleccion = "SELECCION_PARTIDAS" Then
							If partidas_seleccionadas.Contains("<" & pmtA_pos_partidaHija & ">") Then
								pos_concA = partidaA.GetDataPosicion
								AgregarPartidaListado_ComparativaPresupuestosA(partidaA, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, pos_concA, prof, id)
							End If
						Else
							AgregarPartidaListado_ComparativaPresupuestosA(partidaA, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, sub_id, prof, id)
							sub_id += 1
						End If
					End If
					' Advances for every listed child, so the next row never reuses an id.
					id += 1
				End If
				
			Next
			
		End If
		
		' B and C only add what A did not list, so an item present in several budgets gets one
		' row, built from A.
		If tipo_seleccion <> "SELECCION_PARTIDAS" Then
			
			If pmtB.ExisteConcepto(capitulo_hijo) Then
				
				' Chapters found only in B or C have no amount in A.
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
						' Keyed on capitulo and partida within the report database. Anything
						' already written from A, or earlier from this pass, is not added again.
						If CInt(cmd_b.ExecuteScalar) = 0 Then '' no esta
							
							frmMain.txtInfo.Text = capitulo_hijo & "." & concepto_hijo

							If ConceptoPartida.esCapitulo Then
								
								Dim orig As String = ConceptoPartida.GetDataTextoCorto '.resumen
								
								
								' Parte B
								Dim tipoB_ As String = tipoB
								If tipoB_ = "TIPO" Then
									PartidaB_imp = partidaB.GetDataDecimal("imp_tipo")
								ElseIf tipoB_ = "REAL" Then 
									PartidaB_imp = partidaB.GetDataDecimal("imp_real")
								ElseIf tipoB_ = "CERT" Then 
									PartidaB_imp = partidaB.GetDataDecimal("imp_cert")
								End If
								
								' Parte C
								If rutaC <> "" Then
									If pmtC.ExisteConcepto(concepto_hijo) Then
										
										Dim idx_conc_pmtC As Long = pmtC.Concepto(concepto_hijo).GetDataLong("idx")
										
										Dim sql_con As String = "SELECT idx FROM Descomposiciones WHERE [padre]=" & pmtC_idx_conc & " AND [hijo]=" & idx_conc_pmtC
										Dim cmd_con As New OleDb.OleDbCommand(sql_con, pmtC.cnn)
										Dim idx_partida As Long = TLng(cmd_con.ExecuteScalar.ToString)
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
								AgregarPartidaListado_ComparativaPresupuestosB(partidaB, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, sub_id, prof, id)
								sub_id += 1
							End If
							id += 1
							
						End If
						
					End If
				Next
				
			End If
			
			' The C pass uses the same rule, skipping anything already listed from A or B.
			If rutaC <> "" Then
				If pmtC.ExisteConcepto(capitulo_hijo) Then
					
					' Chapters found only in C have no amount in A or B.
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
							If CInt(cmd_b.ExecuteScalar) = 0 Then '' no esta
								
								frmMain.txtInfo.Text = capitulo_hijo & "." & concepto_hijo

								If ConceptoPartida.esCapitulo Then
									
									Dim orig As String = ConceptoPartida.GetDataTextoCorto '.resumen
									
									
									' Parte C
									Dim tipoC_ As String = tipoC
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
									AgregarPartidaListado_ComparativaPresupuestosC(partidaC, capitulo_padre, capitulo_hijo, concepto_hijo, pos_cap_padre, sub_id, prof, id)
									sub_id += 1
								End If
								
								id += 1
							End If
						End If
					Next
					
				End If
			End If
		End If
		
	End Sub
	
	
	''' <summary>
	''' Opens informe_cnn on the Jet file at ruta_informe_base, where it stays open for all later
	''' inserts, and creates the report tables. CREATE TABLE raises an error if a table already
	''' exists, so the file must not contain these tables yet.
	''' </summary>
	Public Sub CrearInformeBase_ComparativaPresupuestos()
		CrearInformeBase()
		
		informe_cnn = New OleDb.OleDbConnection
		informe_cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_informe_base
		informe_cnn.Open()
		
		' codigo is UNIQUE, so each chapter code can appear once in Capitulos.
		Dim sql As String = "CREATE TABLE Capitulos([codigo] TEXT(15) UNIQUE, [nombre] TEXT(100), [importeA] DOUBLE, [importeB] DOUBLE, [importeC] DOUBLE, [id] LONG)"
		Dim cmd As New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' capitulo and partida hold at most 30 characters and textocorto at most 100. id is
		' UNIQUE, which is why the walk keeps a single running counter.
		sql = "CREATE TABLE PartidasCapitulos([idCap] TEXT(50), [capitulo] TEXT(30), [partida] TEXT(30), [ud] TEXT(3), [textocorto] TEXT(100), [textoA] LONGTEXT, [textoB] LONGTEXT, [textoC] LONGTEXT, [cantidadA] DOUBLE, [cantidadB] DOUBLE, [cantidadC] DOUBLE, [precioA] DOUBLE, [precioB] DOUBLE, [precioC] DOUBLE, [importeA] DOUBLE, [importeB] DOUBLE, [importeC] DOUBLE, [esCap] LOGICAL, [prof] LONG, [id] LONG UNIQUE)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		sql = "CREATE INDEX indice1 ON PartidasCapitulos(idCap)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' Backs the capitulo lookups used by the duplicate checks.
		sql = "CREATE INDEX indice2 ON PartidasCapitulos(capitulo)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		sql = "CREATE TABLE Preferencias([con_presupuestoC] LOGICAL, [con_columna1] LOGICAL, [con_columna2] LOGICAL, [con_porcentajes] LOGICAL, [diferencia1] TEXT(3), [diferencia2] TEXT(3), [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		' Same columns as Preferencias.
		sql = "CREATE TABLE PreferenciasSP([con_presupuestoC] LOGICAL, [con_columna1] LOGICAL, [con_columna2] LOGICAL, [con_porcentajes] LOGICAL, [diferencia1] TEXT(3), [diferencia2] TEXT(3), [con_logo] LOGICAL, [con_numero_pagina] LOGICAL)"
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
		sql = "CREATE TABLE otrosDatos([numListado] LONG, [nombrePresupuesto] TEXT(100), [cab1] TEXT(100), [tituloA] TEXT(100), [cab2] TEXT(100), [fecha] TEXT(100), [pagina] LONG, [tituloB] TEXT(100), [tituloC] TEXT(100))"
		
		cmd = New OleDb.OleDbCommand(sql, informe_cnn)
		cmd.ExecuteNonQuery()
		
	End Sub
	
End Module
