' Restructures the budget data: it applies an indirect-cost percentage to every item under a
' chapter, and it repairs priced chapters that have no decomposition rows.
' AñadirCI_descomposiciones finds or creates the "%CI" concept and hands its id to
' InsertarCIcompleto. InsertarCIcompleto walks each chapter's children and first calls
' CambiarLineaSuperdescompuestos on each one. That moves the item's uses under non-chapter parents
' to an unchanged copy, and only then is the CI line added or the price raised. The "esNuevo" flag
' marks items already handled, so they are skipped. CorregirCapitulosVacios is a separate repair.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Public Class clsPMTv8

    Public Sub AñadirCI_descomposiciones()
        Dim concepto_CI As clsConcepto
        Dim costes_indirectos As Decimal
        Dim id_codigoCI As Long
        Dim repeticion As Boolean = False
        Dim cod_CI As String
        Dim comando_sql As String
        Dim consulta As OleDb.OleDbCommand
        Dim nueva_prof As Integer

        ' The stored value is treated as a percentage, so 13 becomes 0.13. It is then zeroed in
        ' memory and through SetOtrosDatos right after being read.
        costes_indirectos = modVarTypes.costes_indirectos / 100
        modVarTypes.costes_indirectos = 0
        SetOtrosDatos("CI", "0")

        cod_CI = "%CI"
        ' An existing "%CI" is reused only when its price equals the new fraction. Otherwise
        ' underscores are appended until the code is free, as in "%CI_", then "%CI__".
        If ExisteConcepto("%CI") Then
            If Concepto("%CI").GetDataPrecio = costes_indirectos Then
                repeticion = True
            Else
                cod_CI = "%CI_"
                While ExisteConcepto(cod_CI)
                    cod_CI = cod_CI & "_"
                End While
            End If
        End If

        If repeticion Then
            concepto_CI = Concepto("%CI")
        Else
            ' The new concept stores the fraction itself as its price, with unit "%". Nothing is
            ' saved until SetDatos is called.
            concepto_CI = Concepto(CrearNuevoConcepto)
            With concepto_CI
                .datos.codigo = cod_CI
                .datos.ud = "%"
                .datos.textocorto = "Costes indirectos...(s/total)"
                .datos.textolargo = ""
                .datos.precio = costes_indirectos
                .datos.es_capitulo = False
                .datos.contiene_subcapitulos = False
                .datos.profundidad = 0
                .datos.uso = 0
                .datos.adjuntos = ""
            End With
            concepto_CI.SetDatos()
        End If
        
        ' The concept is looked up again by id after InsertarCIcompleto, which saves and clears
        ' the Conceptos dataset, and only then is its usage updated.
        id_codigoCI = concepto_CI.GetDataLong("idx")
        InsertarCIcompleto(id_codigoCI, costes_indirectos)
        concepto_CI = Concepto(id_codigoCI)
        concepto_CI.ActualizarUso()

        'Nueva posición del concepto CI obtenida
        comando_sql = "SELECT MAX(prof) AS max_prof_padre FROM Conceptos"
        ' This places the CI concept one depth level below the deepest concept in the table.
        consulta = New System.Data.OleDb.OleDbCommand(comando_sql, cnn)
        nueva_prof = CInt(consulta.ExecuteScalar())
        concepto_CI.SetProfundidad(nueva_prof + 1)


    End Sub

    Public Sub InsertarCIcompleto(ByVal id_codigoCI As Long, ByVal valorCI As Decimal)
        Dim id_cap As Long
        Dim id_part As Long
        Dim cap_seleccionado As clsConcepto
        Dim part_seleccionada As clsConcepto
        Dim descom As clsDescomposicion
        Dim dvCapitulos, dvPartidas As DataView
        Dim comando_sql As String
        Dim consulta As OleDb.OleDbCommand
        Dim dataDS As DataSet = New DataSet
        Dim daCapitulos, daPartidas As OleDbDataAdapter
        Dim cuenta_cap, cuenta_part As Integer
        Dim nuevo_precio As Decimal

        ' Every chapter is visited, and each chapter's direct children are read separately.
        comando_sql = "SELECT idx FROM Conceptos WHERE [esCap]=True"
        consulta = New System.Data.OleDb.OleDbCommand(comando_sql, cnn)
        daCapitulos = New System.Data.OleDb.OleDbDataAdapter(consulta)
        daCapitulos.Fill(dataDS, "Capitulos")
        dvCapitulos = New DataView(dataDS.Tables("Capitulos"))
        For cuenta_cap = 0 To dvCapitulos.Count - 1
            id_cap = dvCapitulos(cuenta_cap)("idx")
            ' The CI concept itself is excluded, so it never gets the percentage applied to
            ' itself. DISTINCT keeps an item that appears twice in one chapter from being listed
            ' twice.
            comando_sql = "SELECT DISTINCT hijo FROM Descomposiciones WHERE [padre]=" & id_cap & " AND [hijo]<>" & id_codigoCI
            consulta = New System.Data.OleDb.OleDbCommand(comando_sql, cnn)
            daPartidas = New System.Data.OleDb.OleDbDataAdapter(consulta)
            daPartidas.Fill(dataDS, "Partidas")
            dvPartidas = New DataView(dataDS.Tables("Partidas"))
            For cuenta_part = 0 To dvPartidas.Count - 1
                id_part = dvPartidas(cuenta_part)("hijo")
                part_seleccionada = Concepto(id_part)
                ' Items already flagged "esNuevo" are skipped, as are subchapters. An item reached
                ' from several chapters is therefore raised only once per run.
                If Not part_seleccionada.GetDataBoolean("esNuevo") And Not part_seleccionada.esCapitulo Then
                    descom = part_seleccionada.Descomposicion()
                    ' This runs before the item changes, so non-chapter parents keep pointing at a
                    ' copy with the original decomposition and price.
                    CambiarLineaSuperdescompuestos(id_part)
                    ' For a decomposed item, a CI line is added and the price is rebuilt from the
                    ' sum of its lines. Otherwise the price is scaled directly: 100 × (1 + 0.13) =
                    ' 113, rounded to decDUO decimals.
                    If descom.numeroHijos > 0 Then
                        descom.InsertarCI(id_codigoCI, valorCI)
                        nuevo_precio = RoundDec(descom.GetSumaReal, decDUO)
                        part_seleccionada.SetDataDecimal("precio", nuevo_precio)
                        part_seleccionada.SetDataBoolean("esNuevo", True)
                    Else
                        nuevo_precio = RoundDec(part_seleccionada.GetDataPrecio * (1 + valorCI), decDUO)
                        part_seleccionada.SetDataDecimal("precio", nuevo_precio)
                        part_seleccionada.SetDataBoolean("esNuevo", True)
                    End If
                End If
                ' This keeps the UI responsive during long runs.
                My.Application.DoEvents()
            Next

            'Es imprescindible dejar la tabla de Partidas vacía ya que Fill añade filas sin eliminar las anteriores
            dataDS.Tables("Partidas").Clear()
            ' Changes are written and the datasets cleared after each chapter, not once at the
            ' end.
            UpdateDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Conceptos")
            ClearDataSet("Descomposiciones")
        Next
        ' The whole budget is recalculated only after every chapter has been processed.
        ActualizarPresupuesto()
    End Sub

    Public Sub CambiarLineaSuperdescompuestos(ByVal id_concepto As Long)
        '24/01/09
        Dim comando_sql As String
        Dim consulta As OleDb.OleDbCommand
        Dim dataDS As DataSet = New DataSet
        Dim daDescomposiciones As OleDbDataAdapter
        Dim dvDescom As DataView
        Dim hay_padre_capitulo, linea_lista As Boolean
        Dim cuenta_descom, id_padre, id_partida, nuevo_id As Long
        Dim suma_hijos As Decimal
        Dim part_seleccionada, padre As clsConcepto
        Dim codigo_linea As String

        part_seleccionada = Concepto(id_concepto)
        ' The copy's code prefixes "_" until it is unused, as in "A01" becoming "_A01", then
        ' "__A01".
        codigo_linea = "_" & part_seleccionada.GetDataCodigo

        Do While ExisteConcepto(codigo_linea)
            codigo_linea = "_" & codigo_linea
        Loop

        'Cambio el hijo de la descomposiciones en las que aparece
        comando_sql = "SELECT idx, padre FROM Descomposiciones WHERE [hijo]=" & id_concepto
        consulta = New System.Data.OleDb.OleDbCommand(comando_sql, cnn)
        daDescomposiciones = New System.Data.OleDb.OleDbDataAdapter(consulta)
        daDescomposiciones.Fill(dataDS, "Descomposiciones")
        dvDescom = New DataView(dataDS.Tables("Descomposiciones"))
        linea_lista = False
        For cuenta_descom = 0 To dvDescom.Count - 1
            id_padre = dvDescom(cuenta_descom)("padre")
            padre = Concepto(id_padre)
            ' Rows whose parent is a chapter stay pointing at the original item; only non-chapter
            ' parents are redirected.
            If Not padre.esCapitulo Then
                ' A single copy is created on the first non-chapter parent and shared by all later
                ' ones. If there is no such parent, no copy is made.
                If Not linea_lista Then
                    nuevo_id = CrearNuevoConcepto()
                    With Concepto(nuevo_id)
                        .SetDataString("codigo", codigo_linea)
                        .datos.codigo = codigo_linea
                        .datos.ud = part_seleccionada.GetDataUnidades
                        ' Single quotes in the copied texts are replaced by periods.
                        .datos.textocorto = part_seleccionada.GetDataTextoCorto.Replace("'", ".")
                        .datos.resumen = part_seleccionada.GetDataString("resumen").Replace("'", ".")
                        .datos.textolargo = part_seleccionada.GetDataTextoLargo.Replace("'", ".")
                        .datos.precio = part_seleccionada.GetDataPrecio
                        .datos.es_capitulo = part_seleccionada.esCapitulo
                        .datos.contiene_subcapitulos = part_seleccionada.contieneSubcapitulos
                        .datos.tipo = part_seleccionada.GetDataTipo
                        .datos.profundidad = 0
                        .datos.adjuntos = ""
                        .datos.info = part_seleccionada.GetDataString("info").Replace("'", ".")
                        .datos.formato = part_seleccionada.GetDataString("formato").Replace("'", ".")
                        .datos.uso = 1
                        .SetDatos()
                        ' The copy receives the original's decomposition lines before any CI line
                        ' is added.
                        CopiarDescomposicion(id_concepto, nuevo_id)

                        ' A decomposed copy gets its price recomputed and is flagged "esNuevo",
                        ' which InsertarCIcompleto's check treats as already processed.
                        If .Descomposicion.numeroHijos > 0 Then
                            .ActualizarPrecio()
                            .SetDataBoolean("esNuevo", True)
                        End If

                        linea_lista = True
                    End With
                End If

                id_partida = dvDescom(cuenta_descom)("idx")
                ' Each redirected row keeps its own id and parent; only its child changes to the
                ' copy.
                Partida(id_partida).SetDataLong("hijo", nuevo_id)
            End If
            My.Application.DoEvents()
        Next

    End Sub

    Public Sub CorregirCapitulosVacios()
        'A principios de 2012 se descubrió que se podía quedar un capítulo no vacio e invisible si un capítulo tenía
        'todas las partidas de su primer nivel de descomposición el mismo color (todas calculadas o todas verdes).
        'En ese caso no se guardaba el precio del capítulo en la tabla de descomposiciones y probablemente por eso
        'no se encontraba el capítulo al abrir los campos extra.
        'La solución es sencilla y similar a la que se utiliza al crear una nueva partida.
        '0. Obtener los capítulos con precio que no se encuentran en la tabla 'Descomposiciones'.
        '1. Crear una nueva línea con un código parecido al del capítulo original (precedido por "_").
        '2. Crear una partida en el capítulo original que apunte a la nueva línea.
        Dim comando_sql As String
        Dim consulta As OleDb.OleDbCommand
        Dim dataDS As DataSet = New DataSet
        Dim daCapitulos As OleDbDataAdapter
        Dim dvCapitulos As DataView
        Dim id_presupuesto, cuenta_cap, id_partida, id_cop As Long
        Dim codigo_linea As String
        Dim part_seleccionada, copia_concepto As clsConcepto
        Dim copia_partida As clsPartida
        Dim precio, cant_concepto As Decimal

        Try
            ' This selects chapters with a positive price that never appear as a parent in
            ' Descomposiciones.
            comando_sql = "SELECT * FROM Conceptos WHERE ([esCap]=True) AND ([precio]>0) AND (NOT [idx] IN (SELECT DISTINCT padre FROM Descomposiciones))"
            consulta = New System.Data.OleDb.OleDbCommand(comando_sql, cnn)
            daCapitulos = New System.Data.OleDb.OleDbDataAdapter(consulta)
            daCapitulos.Fill(dataDS, "Capitulos")
            dvCapitulos = New DataView(dataDS.Tables("Capitulos"))
            For cuenta_cap = 0 To dvCapitulos.Count - 1
                id_presupuesto = dvCapitulos(cuenta_cap)("idx")
                precio = dvCapitulos(cuenta_cap)("precio")
                ' The new line is a plain non-chapter concept carrying the chapter's short text
                ' and price, with usage set to 1.
                id_cop = CrearNuevoConcepto()

                part_seleccionada = Concepto(id_cop)
                codigo_linea = "_" & dvCapitulos(cuenta_cap)("codigo").ToString
                Do While ExisteConcepto(codigo_linea)
                    codigo_linea = "_" & codigo_linea
                Loop

                part_seleccionada.SetDataString("codigo", codigo_linea)
                With part_seleccionada
                    .datos.codigo = codigo_linea
                    .datos.ud = ""
                    .datos.textocorto = dvCapitulos(cuenta_cap)("textocorto").ToString
                    .datos.resumen = ""
                    .datos.textolargo = ""
                    .datos.precio = precio
                    .datos.es_capitulo = False
                    .datos.contiene_subcapitulos = False
                    .datos.tipo = "0"
                    .datos.profundidad = 0
                    .datos.adjuntos = ""
                    .datos.info = ""
                    .datos.formato = ""
                    .datos.uso = 1
                    part_seleccionada.SetDatos()
                End With


                ' The chapter gets a single decomposition row to the new line with factor 1 and
                ' quantity 1. Its amount is therefore 1 × precio, matching the chapter's stored
                ' price.
                id_partida = CrearNuevaPartida(id_presupuesto, id_cop, 1)
                copia_partida = Partida(id_partida)
                copia_partida.SetDataDecimal("factor", 1)
                copia_partida.SetDataDecimal("cant_real", 1)
                copia_partida.SetDataDecimal("imp_real", precio)
                copia_partida.SetDataString("porcentaje", "0 %")
                copia_partida.SetDataInteger("posicion", 1)

                My.Application.DoEvents()
            Next cuenta_cap
            ' Unlike InsertarCIcompleto, this writes all chapters' changes once after the loop.
            UpdateDataSet("Conceptos")
            UpdateDataSet("Descomposiciones")
            ClearDataSet("Conceptos")
            ClearDataSet("Descomposiciones")
        Catch exc As Exception
            'Si hubiera algun error se avisa al usuario
            AddLog("clsPMTv8.CorregirCapitulosVacios: " & exc.Message)
            ' Any exception in the loop is logged with its message and shown to the user as a
            ' generic error box.
            MessageBox.Show("Error corrigiendo los capítulos vacíos. Consulte al servicio técnico.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
