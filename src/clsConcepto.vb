''' <summary>
''' Wraps one row of the Conceptos table in the parent model's DataSet. The row is loaded on demand
''' by code or by idx, and the class offers typed readers and writers over its columns. The Set*
''' writers compare against the current value and then call a SaveUndo_* routine before writing.
''' That routine stamps "fecha" and, when frmGrid1 is open and grabar_deshacer is on, adds a
''' CambiosDH row numbered from the parent's idx_deshacer counter and the shared numUndo/numDH_subId
''' values. The tree logic (duration estimates, amount propagation, quantity totals, deletion,
''' renaming and folder sync) reaches children through Descomposicion() and parents through OleDb
''' queries on Descomposiciones, recursing through concepts built by pmt_padre.Concepto. The
''' attachment methods keep Adjuntos rows and the folders rutaAdjuntos\&lt;id_referencia&gt; in
''' step, reusing files that match by name and MD5.
''' </summary>
Public Class clsConcepto

    '-----------------------------------
    ' VARIABLES MIEMBRO DE LA CLASE
    '-----------------------------------
    '
    Private idx As Long

    ''' <summary>
    ''' Parent model that owns the DataSet, the OleDb connection, the undo counter and the
    ''' Concepto/Partida factories; every lookup, query and save in this class goes through it,
    ''' except the few places that use the global pmt instead.
    ''' </summary>
    Private pmt_padre As clsPMTv8
    ''' <summary>
    ''' Staging copy of the fields that SetDatos writes in one edit; no code here fills it from
    ''' data_row, so callers must set every field, because blank members are written over the stored
    ''' values.
    ''' </summary>
    Public datos As datosConcepto
    ''' <summary>
    ''' Live Conceptos row found by primary key; the getters and setters read and write it directly,
    ''' so changes stay in memory until the parent's UpdateDataSet runs. It stays Nothing when the
    ''' index constructor gets 0 or less.
    ''' </summary>
    Public data_row As DataRow

    ' Estructura de datos del concepto
    ' que se utiliza para manejar con más
    ' facilidad la información y actualizarla
    ' con una transacción única y orientada
    ' a objetos (con la herencia de Undo y Redo)
    '
    ''' <summary>
    ''' Conceptos.uso in a price base: 1 is the concept's own place in the base tree.
    ''' </summary>
    Public Enum Uso
        baseprecios = 1
    End Enum

    ''' <summary>
    ''' Field order matches the assignments in SetDatos and the &lt;datos&gt; list in
    ''' SaveUndo_Actualizar. Three names differ from their columns: es_capitulo maps to esCap,
    ''' contiene_subcapitulos to conSC and profundidad to prof.
    ''' </summary>
    Public Structure datosConcepto
        Public codigo As String
        Public ud As String
        Public textocorto As String
        Public resumen As String
        Public textolargo As String
        Public precio As Decimal
        Public es_capitulo As Boolean
        Public contiene_subcapitulos As Boolean
        Public tipo As String
        Public profundidad As Integer
        Public adjuntos As String
        ''' <summary>
        ''' Written to the "uso" column, which ActualizarUso recounts from Descomposiciones and
        ''' Sumar1Aparicion/Restar1Aparicion move by one.
        ''' </summary>
        Public uso As Integer
        Public observaciones As String
        Public formato As String
        Public info As String
    End Structure


    '-----------------------------------
    ' INICIALIZADORES DE LA CLASE
    '-----------------------------------
    '
    Public Sub New(ByVal codigo As String, ByRef pmtPadre As clsPMTv8)
        ' Stays Nothing unless the code is missing both from the cached rows and after reloading
        ' from the database.
        Dim error_carga As System.Exception
        ' Carga del concepto a partir de su código
        '
        pmt_padre = pmtPadre
        ' Looks in the rows already loaded first, so building the same concept again does not
        ' query the database. The view stays bound to the table, so rows merged in by FillDataSet
        ' below change filter.Count without rebuilding it.
        Dim filter As New DataView(pmt_padre.dataset.Tables("Conceptos"))
        ' Single quotes are doubled, so a code written O'1 becomes the literal 'O''1' inside the
        ' filter expression; the SQL below uses the same escaping.
        filter.RowFilter = "[codigo]='" + Replace(codigo, "'", "''") + "'"
        If filter.Count = 0 Then
            ' Cache miss: loads just the rows with that code into the Conceptos table, then the
            ' same view is checked again.
            pmt_padre.FillDataSet("Conceptos", "SELECT * FROM Conceptos WHERE [codigo]='" + Replace(codigo, "'", "''") + "'")
            If filter.Count = 0 Then error_carga = New System.Exception("clsConcepto.New: " + codigo.ToString)
        End If
        ' In a single-line If both statements depend on the condition, so the view is disposed
        ' before the exception leaves the constructor.
        If error_carga IsNot Nothing Then filter.Dispose() : Throw error_carga
        ' If several rows share the code, the first one in view order is used; its idx is then
        ' used to get the row by primary key.
        idx = filter.Item(0)("idx")
        ' Rows.Find needs the table's primary key on idx; the row found is the same DataRow the
        ' view pointed to.
        data_row = pmt_padre.dataset.Tables("Conceptos").Rows.Find(idx)
        filter.Dispose()
    End Sub

    ''' <summary>
    ''' Loads by primary key; an index of 0 or less only stores the value and never touches the
    ''' table.
    ''' </summary>
    Public Sub New(ByVal indice As Long, ByRef pmtPadre As clsPMTv8)
        Dim error_carga As System.Exception
        ' Carga del concepto a partir de su índice
        '
        idx = indice
        pmt_padre = pmtPadre
        ' Index 0 stands for the root: esCapitulo and contieneSubcapitulos answer True for it
        ' without reading data_row, which stays Nothing here.
        If indice > 0 Then
            data_row = pmt_padre.dataset.Tables("Conceptos").Rows.Find(indice)
            If data_row Is Nothing Then
                ' Cache miss: loads that single row from the database and retries the lookup; a
                ' second miss throws with the index in the message.
                pmt_padre.FillDataSet("Conceptos", "SELECT * FROM Conceptos WHERE [idx]=" & indice)
                data_row = pmt_padre.dataset.Tables("Conceptos").Rows.Find(indice)
                If data_row Is Nothing Then error_carga = New System.Exception("clsConcepto.New: " + indice.ToString)
                If error_carga IsNot Nothing Then Throw error_carga
            End If
        End If
    End Sub

    ''' <summary>
    ''' ToString turns a DBNull code into "", which Eliminar, SaveUndo_Eliminar and
    ''' AgregarDirectorioImagenes test for.
    ''' </summary>
    Function GetDataCodigo() As String
        ' Devuelve el código del concepto
        '
        Return data_row.Item("codigo").ToString
    End Function

    Function GetDataUnidades() As String
        ' Devuelve las unidades del concepto
        '
        Return data_row.Item("ud").ToString
    End Function

    ''' <summary>
    ''' Returns at most 150 characters; the stored text is not shortened.
    ''' </summary>
    Function GetDataTextoCorto() As String
        Dim texto_corto As String
        ' Devuelve el texto corto descriptivo del concepto
        '
        texto_corto = data_row.Item("textocorto").ToString
        ' Example: a 200-character text returns characters 0 to 149. SaveUndo_Actualizar records
        ' this shortened form as the previous value.
        If texto_corto.Length > 150 Then texto_corto = texto_corto.Substring(0, 150)
        Return texto_corto
    End Function

    Function GetDataTextoLargo() As String
        ' Devuelve el texto largo descriptivo del concepto
        '
        Return data_row.Item("textolargo").ToString
    End Function

    Function GetDataTipo() As String
        ' Devuelve la naturaleza del concepto
        '
        Return data_row.Item("tipo").ToString
    End Function

    ''' <summary>
    ''' Generic reader: DBNull prints as "", and a column name that does not exist makes DataRow
    ''' throw.
    ''' </summary>
    Function GetDataString(ByVal campo As String) As String
        Return data_row.Item(campo).ToString
    End Function

    ''' <summary>
    ''' A null or empty column gives -1, so callers can tell a missing link from 0, which is the
    ''' root index. Any other value goes through an implicit conversion from the stored object.
    ''' </summary>
    Function GetDataLong(ByVal campo As String) As Long
        ' Devuelve un campo de la partida como Variante Largo Largo
        '
        If data_row.Item(campo).ToString = "" Then
            Return -1
        Else
            Return data_row.Item(campo)
        End If
    End Function

    ''' <summary>
    ''' A null column reads as False; any other value is converted implicitly.
    ''' </summary>
    Function GetDataBoolean(ByVal campo As String) As Boolean
        ' Devuelve un campo de la partida como Boolean
        '
        If data_row.Item(campo).ToString = "" Then
            Return False
        Else
            Return data_row.Item(campo)
        End If
    End Function

    ''' <summary>
    ''' A null column reads as 0, which is why Sumar1Aparicion turns a null "uso" into 1.
    ''' </summary>
    Function GetDataInteger(ByVal campo As String) As Integer
        ' Devuelve un campo de la partida como Variante Entero
        '
        If data_row.Item(campo).ToString = "" Then
            Return 0
        Else
            Return data_row.Item(campo)
        End If
    End Function

    ''' <summary>
    ''' A null price counts as 0, so totals built from it never see DBNull.
    ''' </summary>
    Function GetDataPrecio() As Decimal
        ' Devuelve el precio del concepto
        '
        If data_row.Item("precio").ToString = "" Then
            Return 0
        Else
            Return data_row.Item("precio")
        End If
    End Function


    ''' <summary>
    ''' An empty date returns Nothing, which for DateTime is DateTime.MinValue. A conversion error
    ''' is logged through AddLog and also gives MinValue instead of propagating.
    ''' </summary>
    Function GetDataFecha() As DateTime
        ' Devuelve la fecha de grabación de los datos del concepto
        '
        Try
            If data_row.Item("fecha").ToString = "" Then
                Return Nothing
            Else
                Return data_row.Item("fecha")
            End If
        Catch ex As Exception
            AddLog("clsConcepto.GetDataFecha: " + ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns days for this chapter: hours are summed over its direct children and divided by 8 at
    ''' the end. Child chapters recurse and their days are multiplied back by 8, so the whole tree
    ''' is summed in hours.
    ''' </summary>
    Function EstimarDuracionCapitulo() As Decimal
        Dim personas, importe_obra As Decimal
        Dim horas, tiempo_medio As Decimal
        Dim tipo_pmt As String

        ' Calcula la duración en días del capítulo
        '
        ' Por ahora calcula cientos de euros de presupuesto por hora de trabajo
        '
        tiempo_medio = 0
        ' Reads the estimation model from the global pmt, with "Obra de reforma" as default; the
        ' chosen case sets the divisor importe_obra used by the amount-based model below.
        tipo_pmt = pmt.GetOtrosDatos("estimacionTiempos", "Obra de reforma")
        Select Case tipo_pmt
            Case "Obra de reforma" : importe_obra = 14000
            Case "Vivienda unifamiliar" : importe_obra = 17000
            Case "Unifamiliares adosadas/pareadas" : importe_obra = 40000
            Case "Bloque de viviendas" : importe_obra = 90000
            Case "Bloque de viviendas grande (o edificio singular)" : importe_obra = 300000
            ' An empty setting switches to the breakdown model, which adds up per-item hours
            ' instead of scaling amounts.
            Case "" : tipo_pmt = "Por descomposiciones"
        End Select
        tiempo_medio = 0

        With Me.Descomposicion
            ' Each row of the decomposition view is a link (partida) whose "hijo" column names the
            ' child concept.
            For i = 0 To .numeroHijos - 1
                Dim idx_partida As Long = .data_view.Item(i).Item("idx")
                Dim partida As clsPartida = Me.pmt_padre.Partida(idx_partida)
                Dim idx_concepto As Long = partida.GetDataLong("hijo")
                Dim concepto As clsConcepto = Me.pmt_padre.Concepto(idx_concepto)
                If concepto.esCapitulo Then
                    ' The child chapter returns days, so ×8 brings it back to hours before the
                    ' final /8.
                    tiempo_medio += concepto.EstimarDuracionCapitulo * 8
                Else
                    ' Breakdown model: hours per unit from EstimarDuracionPartida times the
                    ' measured quantity. The global tipo_listado decides whether cant_tipo or
                    ' cant_real is used, and a duration of 0 or less adds nothing.
                    If tipo_pmt = "Por descomposiciones" Then
                        Dim dur As Decimal = concepto.EstimarDuracionPartida
                        If dur > 0 Then
                            Dim cant As Decimal
                            If tipo_listado = "TIPO" Then
                                cant = partida.GetDataDecimal("cant_tipo")
                            Else
                                cant = partida.GetDataDecimal("cant_real")
                            End If
                            tiempo_medio += cant * dur
                        End If
                    Else
                        Dim imp As Decimal
                        ' Amount model: the link's amount, with the same tipo_listado choice
                        ' between imp_tipo and imp_real, is scaled against importe_obra.
                        If tipo_listado = "TIPO" Then
                            imp = partida.GetDataDecimal("imp_tipo")
                        Else
                            imp = partida.GetDataDecimal("imp_real")
                        End If
                        ' Example: "Obra de reforma" (14000) and imp 7000 give 0.5 × 173.8095… ≈
                        ' 86.90 hours, which the final /8 turns into about 10.86 days.
                        tiempo_medio += (imp / importe_obra) * 173.8095238095240D
                    End If
                End If
            Next
        End With
        'Primer modelo para calcular la estimación del tiempo de ejecución (euros /28000*20*8) 
        'Segundo modelo (Por descomoposiciones) estima el tiempo máximo de un concepto y suma los capítulos.
        'Tercer modelo para calcular la estimación del tiempo de ejecución para los presupuestos bases (euros/28000*28*8)
        'constante 28000*20*8 : cambia en cada obra y 
        'valoracion media sacada del cype 1100€ ejecución y proyecto, 
        'superficie media de fotomediciones 6200m2,
        ' precios base medios 127€/m2, trabajadores necesarios: 1,1 anuales
        'dias laborables /año -->  dias laborable/ meses *12 meses -> 20 dias al mes --> 20. 
        'horas al día --> 8
        'Piense que lo que se ha medido realmente en HR cuenta con hueco que entre medias se trabaja en otros temas: traer herramienta, llevar y viajar a la obra, tomar medidas,etc

        Return tiempo_medio / 8
    End Function


    ''' <summary>
    ''' Returns hours, not days, and takes the slowest component instead of the sum. Each child
    ''' counts as its quantity for hour units, as 0 for percentages, and otherwise as its quantity
    ''' times its own estimate.
    ''' </summary>
    Function EstimarDuracionPartida() As Decimal
        Dim padre, hijo As clsConcepto
        Dim horas, cantidad As Decimal
        Dim tiempo_medio As Decimal

        ' Calcula la duración en horas de la partida
        ' a partir de su descomposición
        '
        tiempo_medio = 0
        Dim con_desc = Descomposicion()
        If con_desc.numeroHijos = 0 Then
            ' Leaf concept: the unit is uppercased and its dots removed, so "h.", "Hr" and "HR."
            ' all match. A leaf in hours counts 1 per unit, and any other leaf counts 0.
            Select Case Me.GetDataUnidades().ToUpper.Replace(".", "")
                Case "HR", "H" : tiempo_medio = 1
            End Select
        Else
            With con_desc
                For i = 0 To .numeroHijos - 1
                    Dim idx_partida As Long = .data_view.Item(i).Item("idx")
                    Dim partida As clsPartida = Me.pmt_padre.Partida(idx_partida)
                    Dim idx_concepto As Long = partida.GetDataLong("hijo")
                    hijo = Me.pmt_padre.Concepto(idx_concepto)

                    ' Same unit normalisation, applied to each child.
                    Select Case hijo.GetDataUnidades.ToUpper.Replace(".", "")
                        Case "HR", "H"
                            cantidad = partida.GetDataDecimal("cant_real")
                        ' Percentage children never add time.
                        Case "%"
                            cantidad = Decimal.Zero
                        Case Else
                            ' Recursion: a child in m2 with cant_real 3 whose own breakdown peaks
                            ' at 0.5 h contributes 1.5 h.
                            cantidad = partida.GetDataDecimal("cant_real") * hijo.EstimarDuracionPartida
                    End Select
                    ' Maximum, not sum: two children of 2 h and 3 h give 3 h.
                    If cantidad > tiempo_medio Then tiempo_medio = cantidad

                    ' Lets the UI handle pending messages during long recursive walks, so event
                    ' handlers can run in the middle of the loop.
                    My.Application.DoEvents()
                Next
            End With
        End If


        Return tiempo_medio
    End Function


    ' Función que comprueba el valor de un OC (TRUE/FALSE)
    ' y almacena su valor asociado en el campo de la tabla Conceptos
    Sub SetDataBoolean(ByVal campo As String, ByVal valor As Boolean)
        ' The compare is done on text: Boolean.ToString gives "True"/"False", which matches how a
        ' stored Boolean prints, so an unchanged flag exits early. A DBNull prints as "", so it
        ' always counts as a change.
        Dim antiguo_valor As String
        '
        antiguo_valor = data_row.Item(campo).ToString
        Dim nuevo_valor = valor.ToString
        If nuevo_valor = antiguo_valor Then Exit Sub
        ' Changes to esNuevo skip SaveUndo_Modificar entirely, so they neither create an undo
        ' entry nor refresh "fecha".
        If campo <> "esNuevo" Then
            SaveUndo_Modificar(campo, nuevo_valor, antiguo_valor)
        End If
        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' Same pattern as SetDataBoolean: text compare, undo entry with both values as text, then a
    ''' direct write; a null column always counts as changed.
    ''' </summary>
    Sub SetDataInteger(ByVal campo As String, ByVal valor As Integer)
        Dim antiguo_valor As String
        '
        antiguo_valor = data_row.Item(campo).ToString
        Dim nuevo_valor = valor.ToString
        If nuevo_valor = antiguo_valor Then Exit Sub
        SaveUndo_Modificar(campo, nuevo_valor, antiguo_valor)
        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' Same text compare and undo entry as SetDataInteger, for Long values such as parent or child
    ''' indexes.
    ''' </summary>
    Sub SetDataLong(ByVal campo As String, ByVal valor As Long)
        Dim antiguo_valor As String
        '
        antiguo_valor = data_row.Item(campo).ToString
        Dim nuevo_valor = valor.ToString
        If nuevo_valor = antiguo_valor Then Exit Sub
        SaveUndo_Modificar(campo, nuevo_valor, antiguo_valor)
        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' Values are compared as given, so "1.0" and "1" count as different. Boolean arguments arrive
    ''' here as "True"/"False" through implicit conversion, and the column converts them back.
    ''' </summary>
    Sub SetDataString(ByVal campo As String, ByVal nuevo_valor As String)
        Dim antiguo_valor As String
        '
        antiguo_valor = data_row.Item(campo).ToString
        If nuevo_valor = antiguo_valor Then Exit Sub
        SaveUndo_Modificar(campo, nuevo_valor, antiguo_valor)
        data_row.Item(campo) = nuevo_valor
    End Sub

    Sub SetDataDecimal(ByVal campo As String, ByVal valor As Decimal)
        Dim antiguo_valor As String
        '
        antiguo_valor = data_row.Item(campo).ToString
        Dim nuevo_valor = valor.ToString
        ' Compared numerically through TDec, so "12.50" against "12.5" is treated as unchanged and
        ' writes nothing; the undo entry stores the new value's text.
        If TDec(nuevo_valor) = TDec(antiguo_valor) Then Exit Sub
        SaveUndo_Modificar(campo, valor.ToString, antiguo_valor)
        data_row.Item(campo) = valor
    End Sub

    ''' <summary>
    ''' Copies every field of datos into the row as one edit. The undo snapshot is taken before the
    ''' row changes, so its &lt;anterior&gt; part still holds the old values.
    ''' </summary>
    Sub SetDatos()
        ' Actualiza los datos del concepto
        '
        SaveUndo_Actualizar()

        ' BeginEdit/EndEdit groups the fifteen assignments, so the row is checked and its change
        ' events raised once at EndEdit instead of after each column.
        data_row.BeginEdit()
        data_row.Item("codigo") = datos.codigo
        data_row.Item("ud") = datos.ud
        data_row.Item("textocorto") = datos.textocorto
        data_row.Item("resumen") = datos.resumen
        data_row.Item("textolargo") = datos.textolargo
        data_row.Item("precio") = datos.precio
        data_row.Item("esCap") = datos.es_capitulo
        data_row.Item("conSC") = datos.contiene_subcapitulos
        data_row.Item("tipo") = datos.tipo
        data_row.Item("prof") = datos.profundidad
        data_row.Item("adjuntos") = datos.adjuntos
        data_row.Item("uso") = datos.uso
        data_row.Item("observaciones") = datos.observaciones
        data_row.Item("info") = datos.info
        data_row.Item("formato") = datos.formato
        data_row.EndEdit()
    End Sub

    ''' <summary>
    ''' idx 0 is the root and always counts as a chapter; for any other concept a null esCap means
    ''' False.
    ''' </summary>
    Function esCapitulo() As Boolean
        ' Devuelve si el elemento es un capítulo
        '
        If idx = 0 Then Return True
        If data_row.Item("esCap").ToString = "" Then
            Return False
        Else
            Return data_row.Item("esCap")
        End If
    End Function

    ''' <summary>
    ''' True when the tipo flags contain "P" anywhere or the code contains "$"; Or evaluates both
    ''' calls.
    ''' </summary>
    Function esParametrico() As Boolean
        ' Devuelve si el elemento es un concepto paramétrico
        If Me.GetDataTipo().Contains("P") Or Me.GetDataCodigo.Contains("$") Then Return True Else Return False
    End Function

    ' Función que devuelve si el capítulo contiene subcapítulos
    Function contieneSubcapitulos() As Boolean
        ' Same rule as esCapitulo applied to conSC: the root always has subchapters, and null
        ' means False.
        If idx = 0 Then Return True
        If data_row.Item("conSC").ToString = "" Then
            Return False
        Else
            Return data_row.Item("conSC")
        End If
    End Function

    ''' <summary>
    ''' A new clsDescomposicion is built on every call, so code that calls Descomposicion several
    ''' times in a row rebuilds it each time.
    ''' </summary>
    Function Descomposicion() As clsDescomposicion
        'Devuelve la descomposición del concepto
        '
        Return New clsDescomposicion(idx, pmt_padre)
    End Function

    ''' <summary>
    ''' Order matters: child links are removed and attachments detached first, then the code and the
    ''' undo snapshot are read while the row can still be read, and only then is the row deleted and
    ''' the table saved.
    ''' </summary>
    Sub Eliminar()
        ' Elimina el concepto
        '

        Dim codigo As String
        ' Set only for priced concepts outside a price base; it decides whether measurement and
        ' certification lines are repointed after the delete.
        Dim reconstruir_cambios As Boolean

        reconstruir_cambios = False

        ' Elimina la descomposición del concepto
        '
        Descomposicion.Eliminar()

        ' Elimina los archivos adjuntos
        '
        EliminarArchivosAdjuntos()

        ' Read before Delete, because a deleted DataRow can no longer be read.
        codigo = Me.GetDataCodigo
        ' Lanza la actualización de cambios sobre conceptos inexistentes
        '
        If codigo <> "" And Not esCapitulo() And Not esPorcentaje() Then
            If Not pmt_padre.esBasePrecios Then reconstruir_cambios = True
        End If
        ' Must come before Delete, because SaveUndo_Eliminar reads the row's current values.
        SaveUndo_Eliminar()

        data_row.Delete()

        ' Saves the deletion to the database at once instead of waiting for a later save.
        pmt_padre.UpdateDataSet("Conceptos")

        If reconstruir_cambios Then
            ' The saved code is passed with 0 so lines that used this concept are repointed
            ' through the parent's routines.
            pmt_padre.ActualizarReferencias_LineasMedicion(codigo, 0)
            pmt_padre.ActualizarReferencias_LineasCertificacion(codigo, 0)
        End If
    End Sub

    ''' <summary>
    ''' Sets this concept's depth and hands depth + 1 to its decomposition, so every direct child
    ''' sits one level below.
    ''' </summary>
    Sub SetProfundidad(ByVal profundidad As Integer)
        ' Establece la profundidad del elemento
        '
        SetDataInteger("prof", profundidad)
        Descomposicion.SetProfundidad(profundidad + 1)
    End Sub

    ''' <summary>
    ''' Replaces the digit part of tipo (0 to 3) and keeps the letter flags such as A, B, F and P.
    ''' Example: "A2F" with tipo "1" becomes "AF1".
    ''' </summary>
    Sub SetNaturaleza(ByVal tipo As String)
        ' Establece el tipo de elemento
        '
        Dim old_tipo As String
        '
        old_tipo = GetDataTipo()
        old_tipo = old_tipo.Replace("0", "").Replace("1", "").Replace("2", "").Replace("3", "")
        old_tipo = old_tipo + tipo
        SetDataString("tipo", old_tipo)
        ' Si el elemento es un capítulo, establece el tipo para los hijos
        '
        If esCapitulo() And pmt_padre.esBasePrecios Then Descomposicion.SetNaturaleza(tipo)

    End Sub

    ''' <summary>
    ''' "A" takes priority over "B", so tipo "AB" returns "Alta"; neither letter gives "Baja".
    ''' </summary>
    Function GetDataImportancia() As String
        Dim tipo As String

        ' Devuelve la importancia de la partida
        '
        tipo = GetDataTipo()
        If tipo.Contains("A") Then Return "Alta"
        If tipo.Contains("B") Then Return "Media" Else Return "Baja"
    End Function

    ''' <summary>
    ''' Removes both importance letters and adds one back. Example: "B1F" with "Alta" becomes "1FA";
    ''' "Baja" or any other text leaves neither letter.
    ''' </summary>
    Sub SetImportancia(ByVal importancia As String)
        Dim tipo As String

        ' Establece la importancia de la partida
        '
        tipo = Me.GetDataTipo.Replace("A", "").Replace("B", "")
        Select Case importancia
            Case "Alta" : tipo += "A"
            Case "Media" : tipo += "B"
        End Select
        SetDataString("tipo", tipo)
    End Sub

    ''' <summary>
    ''' Toggles the "F" flag: present means remove, absent means append, so calling it twice
    ''' restores the original tipo.
    ''' </summary>
    Sub SetFabricante()
        Dim tipo As String
        '
        tipo = Me.GetDataTipo
        If tipo.Contains("F") = True Then tipo = tipo.Replace("F", "") Else tipo += "F"
        SetDataString("tipo", tipo)
    End Sub

    ''' <summary>
    ''' Writes directly instead of through SetDataInteger, but still logs the change; because the
    ''' field is "uso", SaveUndo_Modificar does not refresh "fecha". A null count becomes 1.
    ''' </summary>
    Sub Sumar1Aparicion()
        Dim uso As Integer
        uso = GetDataInteger("uso") + 1
        SaveUndo_Modificar("uso", uso.ToString, data_row.Item("uso").ToString)
        data_row.Item("uso") = uso
    End Sub

    ''' <summary>
    ''' Mirror of Sumar1Aparicion; the shown code sets no lower bound, so a null or 0 count becomes
    ''' -1.
    ''' </summary>
    Sub Restar1Aparicion()
        Dim uso As Integer
        uso = GetDataInteger("uso") - 1
        SaveUndo_Modificar("uso", uso.ToString, data_row.Item("uso").ToString)
        data_row.Item("uso") = uso
    End Sub

    ''' <summary>
    ''' Counts the rows in the database through the parent's connection, so Adjuntos rows added in
    ''' memory but not yet saved are not included.
    ''' </summary>
    Function numeroAdjuntos() As Integer
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim total As Integer
        '
        sql = "SELECT COUNT(*) AS total FROM Adjuntos WHERE [id_concepto]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        ' COUNT(*) always returns a value, so CInt gets 0 when there are no attachments.
        total = CInt(command.ExecuteScalar)
        '
        Return total
    End Function

    ''' <summary>
    ''' Walks upward through every parent in Descomposiciones. rutas holds the ids still to visit in
    ''' the form /a/b/, and rutas_adecuadas collects ids whose parent is the root 0. It returns True
    ''' when only id_capitulo is left pending, or when the roots collected amount to exactly
    ''' id_capitulo.
    ''' </summary>
    Function esDescendienteUnico(ByVal id_capitulo As Long) As Boolean
        Dim command As OleDb.OleDbCommand
        Dim sql, rutas, rutas_adecuadas As String
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim idnt, padre As Long
        Dim filter As DataView

        ' Devuelve verdadero si el concepto es descendiente único de 'id_capitulo'
        '
        rutas = "/" + idx.ToString + "/"
        rutas_adecuadas = "/"
        While rutas <> "/"
            ' Obtiene el primer identificador de la ruta
            '
            idnt = GetFirstNode(rutas)
            ' Elimina el primer nodo de la ruta
            '
            rutas = GetRightRoute(rutas)
            ' Devuelve los padres del elemento con identificador 'idnt'
            '
            sql = "SELECT DISTINCT padre FROM Descomposiciones WHERE [hijo]=" & idnt
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            dataadapter = New OleDb.OleDbDataAdapter(command)
            dataset = New DataSet
            dataadapter.Fill(dataset, "Padres")
            filter = New DataView(dataset.Tables("Padres"))
            ' Añade las nuevas rutas
            '
            For i = 0 To filter.Count - 1
                padre = filter.Item(i)("padre")
                If padre = 0 Then
                    ' A root parent records the node itself, not the 0, in rutas_adecuadas.
                    If Not rutas_adecuadas.Contains("/" + padre.ToString + "/") Then rutas_adecuadas += idnt.ToString + "/"
                Else
                    If Not rutas.Contains("/" + padre.ToString + "/") Then rutas += padre.ToString + "/"
                End If
            Next
            ' Example: concept 7 whose only parent is chapter 3, asked about 3. After 7 is visited
            ' the pending list is exactly "/3/", so the result is True at once. With a second
            ' parent 4 the list becomes "/3/4/" and the walk goes on.
            If rutas = "/" + id_capitulo.ToString + "/" Then
                rutas_adecuadas = rutas
                Exit While
            End If
        End While
        Return rutas_adecuadas = "/" + id_capitulo.ToString + "/"
    End Function

    ''' <summary>
    ''' Recomputes the price of a decomposed concept. Percentage lines are refreshed first so that
    ''' GetSumaReal adds their current values; SetDataDecimal then writes no undo entry when the sum
    ''' is numerically unchanged.
    ''' </summary>
    Sub ActualizarPrecio()
        Dim con_desc As clsDescomposicion
        Dim precio As Decimal

        ' Actualización del precio
        '
        con_desc = Descomposicion()
        con_desc.ActualizarPorcentajes()

        ' Actualización del precio de la descomposición
        '
        precio = con_desc.GetSumaReal()

        ' Actualización del precio
        '
        SetDataDecimal("precio", precio)
    End Sub

    ''' <summary>
    ''' Pushes this concept's price into every link (partida) where it appears as a child, writes
    ''' the three amounts, and marks the parents as changed. Chapters and items follow different
    ''' paths; item parents also get their own price recomputed.
    ''' </summary>
    Sub ActualizarImportes()
        Dim cantidad, cantidad_real, cantidad_certificada As Decimal
        Dim precio, precio_real, precio_certificado As Decimal
        Dim importe, importe_real, importe_certificado As Decimal
        Dim concepto_padre As clsConcepto
        Dim sql As String
        Dim dataset As New DataSet
        Dim dataadapter As New OleDb.OleDbDataAdapter
        Dim command As OleDb.OleDbCommand
        Dim completado As String = ""

        ' Actualiza los importes de las partidas en las que se utiliza
        '
        If esCapitulo() Then
            ' Price bases carry no chapter amounts, so nothing is propagated for them.
            If pmt_padre.esBasePrecios Then Exit Sub
            If Me.Descomposicion().numeroHijos() = 0 Then
                ' A chapter with no children uses its own price as the real total, with tipo and
                ' certified totals at 0. Otherwise the shared total_tipo/total_real/total_cert
                ' values are whatever CalcularTotales leaves.
                total_real = Me.GetDataPrecio()
                total_cert = Decimal.Zero
                total_tipo = Decimal.Zero
            Else
                Me.Descomposicion.CalcularTotales()
            End If
            sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & idx

            ' Actualización de partidas
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            dataadapter.SelectCommand = command
            dataadapter.Fill(dataset, "Descomposiciones")
            Dim filter As New DataView(dataset.Tables("Descomposiciones"))
            ' Only the first link is updated, so this path expects the chapter to appear at least
            ' once in Descomposiciones; with no rows, Item(0) throws.
            Dim idx_partida As Long = filter.Item(0).Item("idx")
            Dim partida As clsPartida = pmt_padre.Partida(idx_partida)
            partida.datos.importe_tipo = total_tipo
            partida.datos.importe_real = total_real
            partida.datos.importe_cert = total_cert
            ' The datos amounts must be set before SetImportesPorcentajes, which takes them from
            ' there.
            partida.SetImportesPorcentajes()

            ' Actualización de capítulo padre
            '
            Dim idx_capitulo As Long = partida.GetDataLong("padre")
            If idx_capitulo > 0 Then
                ' A chapter parent is only flagged esNuevo; that flag is written without an undo
                ' entry.
                pmt_padre.Concepto(idx_capitulo).SetDataBoolean("esNuevo", True)
            End If
        Else
            ' In super-user mode the text shown before the loop is kept so the "(i/n)" counter can
            ' be appended to it on each pass.
            If version_super_usuario Then
                completado = frmMain.txtInfo.Text
            End If
            precio = Me.GetDataPrecio
            sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & idx

            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)

            dataadapter.SelectCommand = command
            dataadapter.Fill(dataset, "Descomposiciones")

            Dim filter As New DataView(dataset.Tables("Descomposiciones"))

            Dim iDes As Integer

            For iDes = 0 To filter.Count - 1

                If version_super_usuario Then
                    If filter.Count > 1 Then

                        frmMain.txtInfo.Text = completado & "(" & iDes & "/" & filter.Count & ")"

                    End If
                    My.Application.DoEvents()
                End If

                Dim idx_partida As Long = filter.Item(iDes).Item("idx")

                Dim partida As clsPartida = pmt_padre.Partida(idx_partida)
                Dim idx_padre As Long = partida.GetDataLong("padre") 'idx padre
                '
                concepto_padre = pmt_padre.Concepto(idx_padre) ' Datos del concepto padre

                ' The three quantities come from the link row, so the same concept can have
                ' different amounts in each place it appears.
                cantidad = partida.GetDataDecimal("cant_tipo")
                cantidad_real = partida.GetDataDecimal("cant_real")
                cantidad_certificada = partida.GetDataDecimal("cant_cert")
                Dim factor As Decimal = partida.GetDataDecimal("factor")
                ' An unset or zero factor counts as 1, so a missing factor never zeroes the
                ' amounts.
                If factor = Decimal.Zero Then factor = Decimal.One

                ' Three cases: a chapter parent with indirect costs (price marked up), a chapter
                ' parent without them, and an item parent, which uses different rounding settings.
                If costes_indirectos <> Decimal.Zero And concepto_padre.esCapitulo Then

                    ' Actualización de partidas cuyo padre es capítulo y existen costes indirectos
                    '

                    ' Actualizar precio con costes indirectos

                    precio_real = RoundDec((precio * (100 + costes_indirectos)) / 100, decDUO)

                    ' Calcular importes
                    '

                    importe = RoundDec((RoundDec((cantidad * factor), decDS)) * precio_real, decDC)
                    importe_real = RoundDec((RoundDec((cantidad_real * factor), decDS)) * precio_real, decDC)
                    importe_certificado = RoundDec((RoundDec((cantidad_certificada * factor), decDS)) * precio_real, decDC)

                ElseIf concepto_padre.esCapitulo Then

                    ' Actualización de partidas cuyo padre es capítulo
                    '
                    precio_real = RoundDec(precio, decDUO)

                    ' Calcular importes
                    '
                    importe = RoundDec((RoundDec((cantidad * factor), decDS)) * precio_real, decDC)
                    ' In this branch and the next one, the rounded value goes into
                    ' precio_real, so precio stays unrounded for later rows in the loop.
                    importe_real = RoundDec((RoundDec((cantidad_real * factor), decDS)) * precio_real, decDC)
                    importe_certificado = RoundDec((RoundDec((cantidad_certificada * factor), decDS)) * precio_real, decDC)

                Else

                    ' Actualización de partidas cuyo concepto es porcentaje
                    ' o cuyo padre es partida
                    '
                    If Me.esPorcentaje Then
                        ' The price precision depends on the concept: percentage (decDI),
                        ' decomposed (decDEC) or simple (decDES). Quantities are then rounded with
                        ' decDRS and amounts with decDI.
                        precio_real = RoundDec(precio, decDI)
                    ElseIf Me.Descomposicion.numeroHijos > 0 Then
                        precio_real = RoundDec(precio, decDEC)
                    Else
                        precio_real = RoundDec(precio, decDES)
                    End If

                    ' Calcular importes
                    '
                    importe = RoundDec((RoundDec((cantidad * factor), decDRS)) * precio_real, decDI)
                    importe_real = RoundDec((RoundDec((cantidad_real * factor), decDRS)) * precio_real, decDI)
                    importe_certificado = RoundDec((RoundDec((cantidad_certificada * factor), decDRS)) * precio_real, decDI)

                End If

                partida.datos.importe_tipo = importe
                partida.datos.importe_real = importe_real
                partida.datos.importe_cert = importe_certificado
                ' Writes the three amounts for this link before the parent is updated, so a parent
                ' recomputing its price sees the new values.
                partida.SetImportesPorcentajes()

                ' Actualiza el campo esNuevo de la partida y el concepto padre 
                '
                If idx_padre > 0 Then
                    ' Actualización precio padre
                    '
                    If Not concepto_padre.esCapitulo Then
                        ' An item parent recomputes its price from its breakdown, which can add
                        ' its own undo entry; chapters only get the esNuevo flag.
                        concepto_padre.ActualizarPrecio()
                    End If

                    'Importes
                    '
                    concepto_padre.SetDataBoolean("esNuevo", True)
                End If

                My.Application.DoEvents()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Manual price entry: stores the price, flags the concept as changed, then asks the parent to
    ''' recompute the whole budget, so each call triggers a full recalculation.
    ''' </summary>
    Sub SetPrecio(ByVal valor As Decimal)
        ' Actualiza el precio manualmente
        '
        SetDataDecimal("precio", valor)
        SetDataBoolean("esNuevo", True)
        '
        pmt_padre.ActualizarPresupuesto()
    End Sub

    ''' <summary>
    ''' A concept counts as a percentage when its code contains "%" or "&amp;" anywhere, for example
    ''' "%CI".
    ''' </summary>
    Function esPorcentaje() As Boolean
        Dim codigo As String
        '
        ' Devuelve si el concepto es porcentaje
        '
        codigo = GetDataCodigo()
        Return codigo.Contains("%") Or codigo.Contains("&")
    End Function

    ''' <summary>
    ''' Records a single-field change. valor and anterior are already text, so callers decide the
    ''' format, such as Boolean.ToString or Decimal.ToString.
    ''' </summary>
    Sub SaveUndo_Modificar(ByVal campo As String, ByVal valor As String, ByVal anterior As String)
        Dim tabla, xml_anterior As String
        Dim row As DataRow
        Dim idx_deshacer As Long

        ' Guarda la información para poder deshacer
        ' la modificación realizada
        '
        If campo <> "uso" And campo <> "prof" Then
            ' "uso" and "prof" are counters and tree levels, so they do not refresh "fecha". Every
            ' other field is stamped even when undo recording is off, because this runs before the
            ' exit below.
            data_row.Item("fecha") = Now()
        End If
        ' Undo is recorded only while frmGrid1 is open and grabar_deshacer is on; otherwise only
        ' the date stamp above takes effect.
        If Not isOpen("frmGrid1") Or Not grabar_deshacer Then Exit Sub

        ' Limpia la opción Deshacer
        '
        LimpiarDeshacer()

        ' Establece la estructura "Undo" de la tabla "Conceptos"
        '
        xml_anterior = ""
        ' The entry is a tag fragment with no root element, and values are inserted as they are,
        ' so whatever reads it back has to parse this same shape.
        xml_anterior += "<idx>" & idx & "</idx>"
        xml_anterior += "<campo>" & campo & "</campo>"
        xml_anterior += "<valor>" & valor & "</valor>"
        xml_anterior += "<anterior>" & anterior & "</anterior>"

        ' Graba la información para poder deshacer
        '
        idx_deshacer = pmt_padre.idx_deshacer
        '
        row = pmt_padre.dataset.Tables("CambiosDH").NewRow
        row.BeginEdit()
        ' Each entry takes the parent's next idx_deshacer value. numUndo is shared with the other
        ' SaveUndo routines, and numDH_subId is increased per entry, so entries under the same
        ' numUndo get rising subIds.
        row.Item("idx") = idx_deshacer
        row.Item("id") = numUndo
        row.Item("tabla") = "Conceptos"
        row.Item("operacion") = dhMODIFICAR
        row.Item("campos") = xml_anterior
        row.Item("subId") = numDH_subId
        row.EndEdit()
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(row)
        '
        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' Snapshot for SetDatos: it stores the old and new values of every field as two pipe-separated
    ''' lists, so one entry can restore the whole row.
    ''' </summary>
    Sub SaveUndo_Actualizar()
        Dim campos, tabla As String
        Dim row As DataRow

        ' Guarda la información para poder deshacer
        '
        data_row.Item("fecha") = Now()
        If Not isOpen("frmGrid1") Or Not grabar_deshacer Then Exit Sub

        ' Limpia la opción Deshacer
        '
        LimpiarDeshacer()

        ' Establece la estructura "Undo" de la tabla "Conceptos"
        '
        campos = ""
        campos += "<idx>" & idx & "</idx>"

        ' Información anterior
        '
        campos += "<anterior>"
        ' The previous text comes from GetDataTextoCorto, so texts longer than 150 characters are
        ' stored shortened in this entry.
        campos += GetDataCodigo() & "|"
        campos += GetDataUnidades() & "|"
        campos += GetDataTextoCorto() & "|"
        campos += GetDataString("resumen") & "|"
        campos += GetDataTextoLargo() & "|"
        campos += GetDataPrecio().ToString & "|"
        campos += esCapitulo().ToString & "|"
        campos += contieneSubcapitulos().ToString & "|"
        campos += GetDataTipo() & "|"
        ' The extra "|" leaves an empty slot so the eleventh position lines up with datos.adjuntos
        ' in the <datos> list, keeping both lists aligned field for field.
        campos += GetDataInteger("prof").ToString & "||"
        campos += GetDataInteger("uso").ToString & "|"
        campos += GetDataString("observaciones") & "|"
        campos += GetDataString("info") & "|"
        campos += GetDataString("formato") & "|"
        campos += "</anterior>"

        ' Datos a registrar
        '
        campos += "<datos>"
        ' Same order as <anterior>: codigo, ud, textocorto, resumen, textolargo, precio, esCap,
        ' conSC, tipo, prof, adjuntos, uso, observaciones, info, formato.
        campos += datos.codigo & "|"
        campos += datos.ud & "|"
        campos += datos.textocorto & "|"
        campos += datos.resumen & "|"
        campos += datos.textolargo & "|"
        campos += datos.precio & "|"
        campos += datos.es_capitulo & "|"
        campos += datos.contiene_subcapitulos & "|"
        campos += datos.tipo & "|"
        campos += datos.profundidad & "|"
        campos += datos.adjuntos & "|"
        campos += datos.uso & "|"
        campos += datos.observaciones & "|"
        campos += datos.info & "|"
        campos += datos.formato & "|"
        campos += "</datos>"

        ' Graba la información para poder Deshacer
        '
        Dim idx_deshacer As Long = pmt_padre.idx_deshacer
        '
        row = pmt_padre.dataset.Tables("CambiosDH").NewRow
        row.BeginEdit()
        row.Item("idx") = idx_deshacer
        row.Item("id") = numUndo
        row.Item("tabla") = "Conceptos"
        row.Item("operacion") = dhACTUALIZAR
        row.Item("campos") = campos
        row.Item("subId") = numDH_subId
        row.EndEdit()
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(row)
        '
        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' Snapshot taken before a row is deleted, in named tags. Unlike the other two SaveUndo
    ''' routines it does not touch "fecha", because the row is about to be deleted.
    ''' </summary>
    Sub SaveUndo_Eliminar()
        Dim tabla, campos, codigo As String
        Dim valor_anterior As Object
        Dim ivalor_anterior As Integer
        Dim row As DataRow
        Dim idx_deshacer As Long

        ' Guarda la información para poder deshacer
        '
        If Not isOpen("frmGrid1") Or Not grabar_deshacer Then Exit Sub

        ' Limpia la opción Deshacer
        '
        LimpiarDeshacer()

        ' Establece la estructura "Undo" para restaurar
        ' los datos del concepto eliminado
        '
        campos = ""
        '
        campos += "<idx>" & idx & "</idx>"
        codigo = GetDataCodigo()
        ' Texts and price are saved only when the concept has a code; adjuntos and observaciones
        ' are always stored empty.
        If codigo <> "" Then
            campos += "<ud>" & GetDataUnidades() & "</ud>"
            campos += "<textocorto>" & GetDataTextoCorto() & "</textocorto>"
            campos += "<resumen>" & GetDataString("resumen") & "</resumen>"
            campos += "<textolargo>" & GetDataTextoLargo() & "</textolargo>"
            campos += "<precio>" & GetDataPrecio().ToString & "</precio>"
            campos += "<adjuntos></adjuntos>"
            campos += "<observaciones></observaciones>"
            campos += "<info>" & GetDataString("info") & "</info>"
            campos += "<formato>" & GetDataString("formato") & "</formato>"
        End If
        ' Code, flags, tipo, depth, use count and date are recorded in every case, so even a
        ' code-less row can be rebuilt structurally.
        campos += "<codigo>" & GetDataCodigo() & "</codigo>"
        campos += "<esCap>" & esCapitulo.ToString & "</esCap>"
        campos += "<conSC>" & contieneSubcapitulos.ToString & "</conSC>"
        campos += "<tipo>" & GetDataTipo() & "</tipo>"
        campos += "<prof>" & GetDataInteger("prof").ToString & "</prof>"
        campos += "<uso>" & GetDataInteger("uso").ToString & "</uso>"
        campos += "<fecha>" & GetDataString("fecha") & "</fecha>"

        ' Graba la información para poder deshacer
        '
        idx_deshacer = pmt_padre.idx_deshacer
        '
        row = pmt_padre.dataset.Tables("CambiosDH").NewRow
        row.BeginEdit()
        row.Item("idx") = idx_deshacer
        row.Item("id") = numUndo
        row.Item("operacion") = dhELIMINAR
        row.Item("tabla") = "Conceptos"
        row.Item("campos") = campos
        row.Item("subId") = numDH_subId
        row.EndEdit()
        pmt_padre.dataset.Tables("CambiosDH").Rows.Add(row)
        '
        pmt_padre.idx_deshacer += 1
        numDH_subId += 1
    End Sub

    ''' <summary>
    ''' Follows the chain of first children, meaning the lowest posicion, down through chapters. It
    ''' returns True when that chain ends in an item with no breakdown, and False when a chapter on
    ''' the chain has no children.
    ''' </summary>
    Function esCapituloUnitario() As Boolean
        Dim sql As String
        Dim idx_hijo As Long
        Dim con_desc As clsDescomposicion
        Dim concepto As clsConcepto
        Dim command As OleDb.OleDbCommand

        ' Sólo aparece el capítulo unitario en el listado o exportar a .Word si es el último capítulo de la descomposición.
        ' Devuelve el hijo que [posicion]=0 (ultimo capitulo y en caso de no tener hijos = Null)
        ' Devuelve verdadero si el elemento es capítulo y su capítulo último no tiene hijos
        '
        sql = "SELECT hijo FROM Descomposiciones WHERE [padre]=" & idx & " ORDER BY posicion"
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        ' ExecuteScalar returns the first row's hijo; with no rows it returns Nothing, which
        ' converts to 0 and gives False below.
        idx_hijo = command.ExecuteScalar
        If idx_hijo = 0 Then
            Return False
        End If
        concepto = pmt_padre.Concepto(idx_hijo)
        If concepto.esCapitulo() Then
            Return concepto.esCapituloUnitario()
        Else
            con_desc = concepto.Descomposicion()
            Return con_desc.numeroHijos() = 0
        End If
    End Function

    ''' <summary>
    ''' Total real quantity over every appearance. Links under a chapter add their cant_real; links
    ''' under an item multiply it by that item's own total. Example: 4 in a chapter plus 2 per unit
    ''' of an item used 3 times gives 4 + 2 × 3 = 10.
    ''' </summary>
    Function GetCantidadRealUtilizada() As Decimal
        Dim cantidad As Decimal
        Dim command As OleDb.OleDbCommand
        Dim sql As String
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim idx_partida, idx_padre As Long
        Dim concepto_padre As clsConcepto
        Dim partida As clsPartida
        Dim cantidadPartida As Decimal

        ' Devuelve la cantidad real utilizada

        ' Recupera la información de las partidas con el elemento
        ' como hijo
        '
        sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Descomposiciones")
        filter = New DataView(dataset.Tables("Descomposiciones"))
        cantidad = Decimal.Zero
        For i = 0 To filter.Count - 1
            idx_partida = filter.Item(i).Item("idx")
            partida = pmt_padre.Partida(idx_partida)
            idx_padre = partida.GetDataLong("padre")
            concepto_padre = pmt_padre.Concepto(idx_padre)
            cantidadPartida = partida.GetDataDecimal("cant_real")
            ' A chapter parent, including the root 0, ends the recursion at that level.
            If concepto_padre.esCapitulo Then
                cantidad += cantidadPartida
            Else
                cantidad += cantidadPartida * concepto_padre.GetCantidadRealUtilizada()
            End If
        Next
        Return cantidad
    End Function

    ''' <summary>
    ''' Same walk as GetCantidadRealUtilizada, but a chapter link counts its cant_tipo while a link
    ''' inside an item still uses cant_real as the per-unit coefficient. Example: cant_tipo 4 in a
    ''' chapter plus 2 per unit of an item whose chapter cant_tipo is 3 gives 10.
    ''' </summary>
    Function GetCantidadTipoUtilizada() As Decimal
        Dim cantidad As Decimal
        Dim command As OleDb.OleDbCommand
        Dim sql As String
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim idx_partida, idx_padre As Long
        Dim concepto_padre As clsConcepto
        Dim partida As clsPartida
        Dim cantidadPartida As Decimal

        ' Devuelve la cantidad tipo utilizada

        ' Recupera la información de las partidas con el elemento
        ' como hijo
        '
        sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Descomposiciones")
        filter = New DataView(dataset.Tables("Descomposiciones"))
        cantidad = Decimal.Zero
        For i = 0 To filter.Count - 1
            idx_partida = filter.Item(i).Item("idx")
            partida = pmt_padre.Partida(idx_partida)
            idx_padre = partida.GetDataLong("padre")
            concepto_padre = pmt_padre.Concepto(idx_padre)
            If concepto_padre.esCapitulo Then
                cantidadPartida = partida.GetDataDecimal("cant_tipo")
                cantidad += cantidadPartida
            Else
                cantidadPartida = partida.GetDataDecimal("cant_real")
                cantidad += cantidadPartida * concepto_padre.GetCantidadTipoUtilizada()
            End If
        Next
        Return cantidad
    End Function

    ''' <summary>
    ''' Same database count as numeroAdjuntos, reduced to a yes/no answer; unsaved in-memory rows
    ''' are not seen.
    ''' </summary>
    Function tieneAdjuntos() As Boolean
        Dim total As Integer
        Dim sql As String
        Dim command As OleDb.OleDbCommand

        ' Devuelve si el elemento tiene archivos adjuntos
        '
        sql = "SELECT COUNT(*) AS total FROM Adjuntos WHERE [id_concepto]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        total = CInt(command.ExecuteScalar)
        Return total > 0
    End Function


    ''' <summary>
    ''' With completa set, only the first file name that matches the LIKE pattern is passed to
    ''' ContienePalabraCompleta, and other matches are not checked. Without it, any substring match
    ''' counts.
    ''' </summary>
    Function contieneAA(ByVal palabra As String, ByVal completa As Boolean) As Boolean
        Dim total As Integer
        Dim valor, sql As String
        Dim command As OleDb.OleDbCommand

        ' Comprueba si el nombre de archivo final contiene "palabra"
        ' por separado (comienzo, fin o con separadores)
        '
        If completa Then
            '
            sql = "SELECT nombre_archivo FROM Adjuntos WHERE [id_concepto]=" & idx & " AND [nombre_archivo] LIKE ?"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            ' OleDb parameters are positional, so the name given here does not matter. A "%" or
            ' "_" inside palabra also acts as a LIKE wildcard.
            command.Parameters.AddWithValue("@nombre_archivo", "%" & palabra & "%")
            valor = command.ExecuteScalar
            Return ContienePalabraCompleta(valor, palabra)
        Else
            sql = "SELECT COUNT(*) AS total FROM Adjuntos WHERE [id_concepto]=" & idx & " AND [nombre_archivo] LIKE ?"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            command.Parameters.AddWithValue("@nombre_archivo", "%" & palabra & "%")
            total = command.ExecuteScalar
            Return total > 0
        End If
    End Function

    ''' <summary>
    ''' Runs only in super-user mode and when the "con_conceptosNulos" setting is "NO", its default.
    ''' All missing files are gathered into one message instead of one per file.
    ''' </summary>
    Sub RevisarArchivosAdjuntos()
        Dim command As OleDb.OleDbCommand
        Dim sql, ruta, archivo, mensaje As String
        Dim id_referencia As Long
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim url As String
        Dim titulo As String

        ' Revisa la existencia de los archivos adjuntos
        '
        mensaje = ""
        If version_super_usuario And pmt.GetOtrosDatos("con_conceptosNulos", "NO") = "NO" Then
            sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " ORDER BY [posicion]"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            dataadapter = New OleDb.OleDbDataAdapter(command)
            dataset = New DataSet
            dataadapter.Fill(dataset, "Adjuntos")
            filter = New DataView(dataset.Tables("Adjuntos"))
            For i = 0 To filter.Count - 1
                archivo = filter.Item(i).Item("nombre_archivo").ToString
                id_referencia = filter.Item(i).Item("id_referencia")
                titulo = filter.Item(i).Item("titulo").ToString
                url = filter.Item(i).Item("url").ToString
                ' Observation rows (titulo "#") and rows with a url have no local file to check.
                If titulo <> "#" And url = "" Then
                    ' Files live in the folder of their owner (id_referencia), which can be
                    ' another concept's folder when the file is shared.
                    ruta = pmt_padre.rutaAdjuntos + "\" + id_referencia.ToString
                    archivo = ruta + "\" + archivo
                    If Not ExisteArchivo(archivo) Then mensaje &= archivo & vbCrLf
                End If
            Next
            If mensaje <> "" Then MessageBox.Show("Error: no se han encontrado los archivos:" + vbCrLf + vbCrLf + mensaje, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Renumbers positions 1..n in their current order and updates only the rows that change; for
    ''' example 2, 5, 9 become 1, 2, 3. The cached Adjuntos table is cleared afterwards.
    ''' </summary>
    Sub OrdenarArchivosAdjuntos()
        Dim command As OleDb.OleDbCommand
        Dim sql As String
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim idx_adjunto As Long
        Dim i, posicion As Integer

        ' Ordena correlativamente las posiciones de los
        ' archivos adjuntos del concepto
        '
        ' Ahora, según Índice de Cambios, no es obligatorio que el orden
        ' en la base de datos de conceptos sea correlativo. Esta función
        ' deberá corregir este hecho y aplicarse en RevisarArchivosAdjuntos
        '
        sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " ORDER BY [posicion]"
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Adjuntos")
        filter = New DataView(dataset.Tables("Adjuntos"))
        For i = 0 To filter.Count - 1
            idx_adjunto = filter.Item(i).Item("idx")
            posicion = filter.Item(i).Item("posicion")
            ' Rows with equal posicion keep whatever order the query returns.
            If posicion <> i + 1 Then pmt_padre.SetPosicionAdjunto(idx_adjunto, i + 1)
        Next
        pmt_padre.ClearDataSet("Adjuntos")
    End Sub

    ''' <summary>
    ''' Detaches this concept's attachments: shared files it owns are handed to the parent's
    ''' reference routines, the rows get a negated id_concepto, and the attachment folder is renamed
    ''' and removed.
    ''' </summary>
    Sub EliminarArchivosAdjuntos()
        '
        ' Elimina los archivos AA del concepto y de los hijos
        ' partiendo del capítulo
        '
        Dim command As OleDb.OleDbCommand
        Dim sql As String
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim i As Integer
        Dim id_referencia As Long
        Dim nombre As String
        Dim carpeta As String
        Dim titulo As String

        sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " ORDER BY [posicion]"
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Adjuntos")
        filter = New DataView(dataset.Tables("Adjuntos"))
        For i = 0 To filter.Count - 1
            id_referencia = filter.Item(i).Item("id_referencia")
            nombre = filter.Item(i).Item("nombre_archivo")
            titulo = filter.Item(i).Item("titulo")
            ' Observations ("#") have no file; only files owned by this concept (id_referencia =
            ' idx) can have references elsewhere.
            If titulo <> "#" Then
                If idx = id_referencia Then
                    If pmt_padre.ExistenReferenciasAA(id_referencia, nombre) Then pmt_padre.TrasladarReferenciasAA(id_referencia, nombre)
                End If
            End If
        Next
        ' Saves whatever the reference routines changed in the cached Adjuntos table before the
        ' direct UPDATE below runs against the database.
        pmt_padre.UpdateDataSet("Adjuntos")
        pmt_padre.ClearDataSet("Adjuntos")

        ' modificar idx a negativos para
        ' evitar conflictos con otros conceptos
        '
        pmt_padre.Ejecutar("UPDATE Adjuntos SET id_concepto=" & idx * -1 & " WHERE [id_concepto]=" & idx)

        ' Renombrar carpeta
        '
        carpeta = pmt_padre.rutaAdjuntos + "\" + idx.ToString
        ' The new name "-" & idx gives "-42" for concept 42, matching the negated id_concepto.
        RenombrarCarpeta(carpeta, "-" & idx)

        ' Eliminar carpeta renombrada
        '
        EliminarCarpeta(carpeta)
    End Sub


    ''' <summary>
    ''' Scans the files in position order and stops at the first image extension. The extension is
    ''' taken from the last dot and lowercased, so "PLANO.JPG" counts; a name with no dot never
    ''' matches.
    ''' </summary>
    Function tieneImagenes() As Boolean
        Dim sql, nombre As String
        Dim command As OleDb.OleDbCommand
        Dim i As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim extension As String
        Dim result As Boolean

        ' Comprueba si alguno de los archivos adjuntos es una imagen
        '
        result = False

        sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " ORDER BY [posicion]"
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Adjuntos")
        filter = New DataView(dataset.Tables("Adjuntos"))
        For i = 0 To filter.Count - 1
            nombre = filter.Item(i).Item("nombre_archivo")
            If nombre.Contains(".") Then extension = nombre.ToLower.Substring(nombre.LastIndexOf(".")) Else extension = ""
            If extension = ".bmp" Or extension = ".pcx" Or extension = ".gif" Or extension = ".jpg" _
                    Or extension = ".png" Or extension = ".tif" Then result = True : Exit For
        Next
        Return result
    End Function

    ''' <summary>
    ''' Adds an observation (titulo "#"), a url-only entry or a file. A file with the same name and
    ''' MD5 is skipped, and one with the same name but different MD5 updates the existing rows and
    ''' returns. Otherwise a file already stored elsewhere is reused by pointing id_referencia at
    ''' its owner, or copied into this concept's folder. New rows are inserted at posicion and
    ''' saved.
    ''' </summary>
    Sub AñadirArchivoAdjunto(ByVal id_concepto_base As Long, ByVal ruta_archivo As String, ByVal posicion As Integer, ByVal titulo As String, ByVal url As String)
        Dim command As OleDb.OleDbCommand
        Dim sql, carpeta, extension As String
        Dim md5 As String = ""
        Dim nuevo_nombre_archivo As String
        Dim filter As DataView
        Dim idxAdj, id_referencia As Long
        Dim i, nueva_posicion As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim compartir As Boolean = False
        Dim ruta_adjuntos As String = pmt_padre.rutaAdjuntos

        ' Si no existe el fichero que se quiere subir no se hace nada
        If titulo <> "#" And url = "" And Not ExisteArchivo(ruta_archivo) Then
            Exit Sub
        End If
        '
        frmMain.tsbGuardar.Enabled = True

        ' Hace una copia en la carpeta del proyecto del archivo
        ' adjunto. Si la redimensiona, copia la nueva versión
        '
        If titulo = "#" Then ' Observaciones
            ' The observation text is stored in nombre_archivo, and identical text on the same
            ' concept is not added twice.
            nuevo_nombre_archivo = ruta_archivo
            carpeta = ""
            md5 = ""
            '
            sql = "SELECT * FROM Adjuntos WHERE  [id_concepto]=" & idx & " AND [nombre_archivo]=?;"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            ' If() turns a Nothing text into "" so the parameter always has a value.
            command.Parameters.AddWithValue("@nombre_archivo", If(nuevo_nombre_archivo, ""))
            dataadapter = New OleDb.OleDbDataAdapter(command)
            dataset = New DataSet
            dataadapter.Fill(dataset, "Adjuntos")
            filter = New DataView(dataset.Tables("Adjuntos"))
            If filter.Count > 0 Then Exit Sub
            '
            id_referencia = idx
        Else
            If ruta_archivo = "" Then
                ' With no local path the url itself serves as the name.
                nuevo_nombre_archivo = url
            Else
                ' Example: "Plano%20A'1.pdf" is stored as "Plano A´1.pdf", so the names used in
                ' SQL and folders contain no encoded spaces or straight quotes.
                nuevo_nombre_archivo = My.Computer.FileSystem.GetFileInfo(ruta_archivo).Name.Replace("%20", " ").Replace("'", "´")
                '
                ' Si el archivo existe?
                '
                If ExisteArchivo(ruta_archivo) Then
                    ' Calcula el md5 del archivo
                    '
                    md5 = GetMD5(ruta_archivo)

                    ' Si el MD5 ya está, el archivo ya está
                    ' cargado, sólo falta verificar el nombre
                    '
                    sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " AND [nombre_archivo]=? AND [md5]=?;"

                    command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
                    command.Parameters.AddWithValue("@nombre_archivo", nuevo_nombre_archivo)
                    command.Parameters.AddWithValue("@md5", md5)
                    dataadapter = New OleDb.OleDbDataAdapter(command)
                    dataset = New DataSet
                    '
                    dataadapter.Fill(dataset, "Adjuntos")
                    filter = New DataView(dataset.Tables("Adjuntos"))
                    ' Same name and same MD5 on this concept means the file is already attached,
                    ' so nothing changes.
                    If filter.Count > 0 Then Exit Sub ' El archivo ya existe
                    sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " AND [nombre_archivo]=?;"
                    '
                    command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
                    command.Parameters.AddWithValue("@nombre_archivo", nuevo_nombre_archivo)
                    dataadapter = New OleDb.OleDbDataAdapter(command)
                    dataset = New DataSet
                    '
                    dataadapter.Fill(dataset, "Adjuntos")
                    filter = New DataView(dataset.Tables("Adjuntos"))
                    ' Same name with a different MD5 is treated as a new version: compartir sends
                    ' control to the update block further down instead of creating a row.
                    If filter.Count > 0 Then
                        ' Guarda el identificador de la fila del archivo que se está actualizando
                        '
                        idxAdj = filter.Item(0).Item("idx")
                        '
                        ' Hay que actualizarlo
                        '
                        compartir = True
                        '
                        If version_super_usuario Then
                            id_referencia = filter.Item(0).Item("id_referencia")
                            '
                            ' Si el archivo a actualizar no es del concepto padre
                            ' no permite actualizar
                            '
                            If id_referencia <> idx Then
                                MessageBox.Show("Para actualizar un archivo adjunto sitúese en el propietario del mismo.")
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Comprueba si existen archivos con el mismo
                    ' MD5 y mismo nombre de archivo
                    '
                    sql = "SELECT * FROM Adjuntos WHERE [id_referencia]>0 AND [id_concepto]>0 AND [nombre_archivo]=? AND [md5]=?;"
                    ' The > 0 conditions skip rows whose ids EliminarArchivosAdjuntos has negated,
                    ' so detached files are never reused.
                    command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
                    command.Parameters.AddWithValue("@nombre_archivo", nuevo_nombre_archivo)
                    command.Parameters.AddWithValue("@md5", md5)
                    dataadapter = New OleDb.OleDbDataAdapter(command)
                    dataset = New DataSet
                    dataadapter.Fill(dataset, "Adjuntos")
                    filter = New DataView(dataset.Tables("Adjuntos"))
                    If filter.Count > 0 Then
                        ' Existe el archivo, comprueba la ruta
                        '
                        id_referencia = filter.Item(0).Item("id_referencia")
                    Else
                        If version_super_usuario Then
                            ' Comprueba si existe otro archivo con el mismo
                            ' MD5 con otro nombre
                            '
                            sql = "SELECT * FROM Adjuntos WHERE [id_referencia]>0 AND [id_concepto]>0 AND [md5]=?;"
                            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
                            command.Parameters.AddWithValue("@md5", md5)
                            dataadapter = New OleDb.OleDbDataAdapter(command)
                            dataset = New DataSet
                            dataadapter.Fill(dataset, "Adjuntos")
                            filter = New DataView(dataset.Tables("Adjuntos"))
                            If filter.Count > 0 Then
                                id_referencia = filter.Item(0).Item("id_referencia")
                                ' Super-user reuse also adopts the other file's name, so the same
                                ' content is not stored twice under different names.
                                nuevo_nombre_archivo = filter.Item(0).Item("nombre_archivo")
                            Else
                                id_referencia = idx
                            End If
                        Else
                            ' Establece el identificador de referencia
                            '
                            id_referencia = idx
                        End If
                    End If

                    ' Comprueba que el archivo pertenece a este capítulo
                    '
                    If id_referencia = idx Then
                        ' Despite its name, carpeta holds the full destination path of the file,
                        ' not a folder.
                        carpeta = ruta_adjuntos + "\" + id_referencia.ToString + "\" + nuevo_nombre_archivo

                        ' Comprueba si existe la carpeta del concepto
                        '
                        If Not ExisteCarpeta(ruta_adjuntos + "\" + id_referencia.ToString) Then
                            CrearCarpeta(ruta_adjuntos + "\" + id_referencia.ToString)
                        End If

                        ' Comprueba que no se trata del mismo archivo
                        '
                        If ruta_archivo <> carpeta Then
                            ' Comprueba si existe el archivo
                            '
                            If ExisteArchivo(carpeta) Then
                                ' Comprueba si el archivo está abierto
                                '
                                If IsFileOpen(carpeta) Then MessageBox.Show("El archivo a reemplazar está abierto por lo que no se ha podido actualizar.") : Exit Sub
                            End If
                            ' Copia el archivo
                            '
                            CopiarArchivo(ruta_archivo, carpeta)
                        End If

                        ' Comprueba si es una imagen
                        ' y la copia directamente si es el caso
                        '
                        If nuevo_nombre_archivo.Contains(".") Then extension = nuevo_nombre_archivo.ToLower.Substring(nuevo_nombre_archivo.LastIndexOf(".")) Else extension = ""
                        ' For images the old thumbnail is removed first. A ready-made ".thumb.jpg"
                        ' beside the source is copied when present; otherwise CrearMiniatura
                        ' builds one from the stored copy.
                        If extension = ".jpg" Or extension = ".gif" Or extension = ".bmp" _
                            Or extension = ".png" Or extension = ".tif" Or extension = ".jpeg" Then
                            ' Borra el archivo thumbnail si existe
                            '
                            EliminarArchivo(carpeta + ".thumb.jpg")

                            ' Construye el thumb si es imagen
                            '
                            If ExisteArchivo(ruta_archivo + ".thumb.jpg") Then
                                If Not ExisteArchivo(carpeta + ".thumb.jpg") Then CopiarArchivo(ruta_archivo + ".thumb.jpg", carpeta + ".thumb.jpg")
                            Else
                                CrearMiniatura(carpeta)
                            End If
                        End If
                    End If

                    ' Si se trata de actualizar, actualizar los enlaces
                    ' en el PMT de este (los 'idx' de las 'referencias')
                    '
                    If compartir Then
                        ' An update rewrites the reference, date, MD5 and url of the existing rows
                        ' through the global pmt. Super-user mode changes every row that
                        ' references this concept under that name; otherwise only the row found
                        ' earlier is changed.
                        If version_super_usuario Then
                            sql = "SELECT idx FROM Adjuntos WHERE [id_referencia]=" & idx & " AND [nombre_archivo]=?;"
                            command = New OleDb.OleDbCommand(sql, pmt.cnn)
                            command.Parameters.AddWithValue("@nombre_archivo", nuevo_nombre_archivo)
                            dataadapter = New OleDb.OleDbDataAdapter(command)
                            dataset = New DataSet
                            dataadapter.Fill(dataset, "Adjuntos")
                            filter = New DataView(dataset.Tables("Adjuntos"))
                            For i = 0 To filter.Count - 1
                                idxAdj = filter.Item(i).Item("idx")
                                pmt.SetReferenciaAdjunto(idxAdj, id_referencia)
                                pmt.SetFechaAdjunto(idxAdj, Now.ToString)
                                pmt.SetMD5Adjunto(idxAdj, md5)
                                pmt.SetUrlAdjunto(idxAdj, "")
                            Next
                        Else
                            pmt.SetReferenciaAdjunto(idxAdj, id_referencia)
                            pmt.SetFechaAdjunto(idxAdj, Now.ToString)
                            pmt.SetMD5Adjunto(idxAdj, md5)
                            pmt.SetUrlAdjunto(idxAdj, "")
                        End If
                        ' Updates end here: no new row is created and UpdateDataSet is not called
                        ' by this path.
                        Exit Sub
                    End If
                Else
                    ' Reached when a url is given and the local path does not exist, so this
                    ' concept is recorded as the owner.
                    id_referencia = idx
                End If
            End If

        End If

        ' Nueva Imagen o archivo diferente al que se intenta reemplazar
        '
        'Comprueba el ultimo numero de Adj del concepto
        If posicion = 0 Then
            'Sumamos porque el num adj empieza desde 1
            nueva_posicion = numeroAdjuntos() + 1
        Else
            ' Inserting at posicion moves every row at or after it up one place. Example: rows at
            ' 1, 2, 3 with posicion 2 become 1, 3, 4, and the new row takes 2.
            sql = "SELECT idx, posicion FROM Adjuntos WHERE [id_concepto]=" & idx & " AND [posicion]>=" & posicion & ";"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            dataadapter = New OleDb.OleDbDataAdapter(command)
            dataset = New DataSet
            dataadapter.Fill(dataset, "Adjuntos")
            filter = New DataView(dataset.Tables("Adjuntos"))
            For i = 0 To filter.Count - 1
                idxAdj = filter.Item(i).Item("idx")
                nueva_posicion = CInt(filter.Item(i).Item("posicion")) + 1
                pmt_padre.SetPosicionAdjunto(idxAdj, nueva_posicion)
            Next
            nueva_posicion = posicion
        End If

        '
        If ruta_archivo = "" Then
            ' Without a local path the url is passed where the other call passes the file name,
            ' with idx as its own reference and no MD5.
            pmt_padre.CrearNuevoAdjunto(idx, nueva_posicion, idx, url, "", titulo, "")
        Else
            ' Añade el archivo adjunto al PMT
            '
            pmt_padre.CrearNuevoAdjunto(idx, nueva_posicion, id_referencia, nuevo_nombre_archivo, md5, titulo, url)
        End If

        'GRABO A DISCO
        pmt_padre.UpdateDataSet("Adjuntos")
    End Sub

    ''' <summary>
    ''' Returns False when the concept appears under more than one parent. With no links,
    ''' ExecuteScalar gives Nothing, CLng makes it 0, and the root counts as a chapter, so an
    ''' unlinked concept returns True.
    ''' </summary>
    Function tienePadreUnicoCapitulo() As Boolean
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim total, idx_padre As Long
        Dim concepto_padre As clsConcepto

        ' Comprueba si el elemento tiene un padre capítulo
        ' y que sea único
        '
        sql = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        total = CInt(command.ExecuteScalar)
        If total > 1 Then Return False
        sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        idx_padre = CLng(command.ExecuteScalar)
        concepto_padre = pmt_padre.Concepto(idx_padre)
        Return concepto_padre.esCapitulo()
    End Function

    ''' <summary>
    ''' True as soon as any link has parent 0, the root index; the loop stops at the first match.
    ''' </summary>
    Function tienePadreCapituloRaiz() As Boolean
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim idx_padre As Long
        Dim i As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim result As Boolean

        ' Comprueba si el elemento tiene como padre el capítulo raíz
        '
        result = False

        sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Padres")
        filter = New DataView(dataset.Tables("Padres"))
        i = 0
        While Not result And i < filter.Count
            idx_padre = filter.Item(i).Item("padre")
            If idx_padre = 0 Then result = True
            i += 1
        End While
        Return result
    End Function

    ''' <summary>
    ''' True when any parent is a chapter; a root parent also counts, because Concepto(0).esCapitulo
    ''' is always True.
    ''' </summary>
    Function tienePadreCapitulo() As Boolean
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim idx_padre As Long
        Dim concepto_padre As clsConcepto
        Dim i As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim result As Boolean

        ' Comprueba si el elemento tiene un padre capítulo
        '
        result = False

        sql = "SELECT padre FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Padres")
        filter = New DataView(dataset.Tables("Padres"))
        i = 0
        While Not result And i < filter.Count
            idx_padre = filter.Item(i).Item("padre")
            concepto_padre = pmt_padre.Concepto(idx_padre)
            If concepto_padre.esCapitulo() Then result = True
            i += 1
        End While
        Return result
    End Function

    ''' <summary>
    ''' Compares the codes of the direct children, not their indexes, so a child whose code matches
    ''' codigo_hijo is found even under a different idx.
    ''' </summary>
    Function tieneHijo(ByVal codigo_hijo As String) As Boolean
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim idx_hijo As Long
        Dim concepto As clsConcepto
        Dim i As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim result As Boolean

        ' Comprueba si el elemento está como hijo del capítulo que se pasa como
        ' parámetro. Añadido 'codigo_hijo' para evitar un bug del texto divisorio.
        result = False

        sql = "SELECT hijo FROM Descomposiciones WHERE [padre]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Hijos")
        filter = New DataView(dataset.Tables("Hijos"))
        i = 0
        While Not result And i < filter.Count
            idx_hijo = filter.Item(i).Item("hijo")
            concepto = pmt_padre.Concepto(idx_hijo)
            If codigo_hijo = concepto.GetDataCodigo Then result = True
            i += 1
        End While
        Return result
    End Function


    ''' <summary>
    ''' Returns the first parent flagged esCap in the Conceptos table, or 0 when there is none, the
    ''' same value as the root index. i is never assigned, so Item(i) is always row 0.
    ''' </summary>
    Function padreVerdadero() As Long
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim i As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim result As Boolean = False

        ' Devuelve el padre Capítulo
        '
        ' ESTO ESTA HECHO PARA SACAR EL PADRE DEL ULTIMO NIVEL DE LES PARTIDAS
        sql = "SELECT padre FROM Descomposiciones WHERE ([hijo]=" & idx & ") AND padre IN (SELECT idx FROM Conceptos WHERE esCap=True)"
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        dataadapter = New OleDb.OleDbDataAdapter(command)
        dataset = New DataSet
        dataadapter.Fill(dataset, "Padres")
        filter = New DataView(dataset.Tables("Padres"))
        If filter.Count = 0 Then
            Return 0
        Else
            Return filter.Item(i).Item("padre")
        End If
    End Function


    ''' <summary>
    ''' Recounts how many links use this concept as child. SetDataInteger writes nothing when the
    ''' count is unchanged, and "uso" changes do not refresh "fecha".
    ''' </summary>
    Sub ActualizarUso()
        ' Actualiza el campo uso del elemento consultando
        ' el número de veces que aparece en Descomposiciones
        '
        Dim sql As String
        Dim command As OleDb.OleDbCommand
        Dim uso As Integer

        ' Actualiza el campo de uso
        '
        sql = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & idx
        command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
        uso = CInt(command.ExecuteScalar)
        SetDataInteger("uso", uso)

    End Sub

    ''' <summary>
    ''' Builds a chapter tree from a folder tree. Each subfolder becomes a child chapter, or is
    ''' matched to an existing child when recatalogar is set, and is processed recursively. The
    ''' image files at this level are then attached to this concept.
    ''' </summary>
    Sub AgregarDirectorioImagenes(ByVal ruta_directorio As String, ByVal recatalogar As Boolean)
        Dim command As OleDb.OleDbCommand
        Dim sql, cod_padre, codigo, archivo As String
        Dim concepto As clsConcepto = Nothing
        Dim idx_concepto, idx_partida, idx_filter As Long
        Dim i, nume, posicion_partida As Integer
        Dim texto_corto, referencias As String
        Dim con_desc As clsDescomposicion
        Dim filter As DataView
        Dim encontrado, actualizar As Boolean
        Dim extension, titulo, destino As String
        '
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim num_hijos As String
        '
        cod_padre = ""
        referencias = ""
        con_desc = Descomposicion()
        ' num_hijos is text, but the "+ 1" below adds numerically: with 3 children, CInt("3" + 1)
        ' gives 4, so new links continue after the existing ones.
        num_hijos = con_desc.numeroHijos
        nume = 1
        If idx <> 0 Then
            cod_padre = GetDataCodigo() ' Código del capítulo
            referencias = GetDataString("info")
        End If
        For Each carpeta As String In My.Computer.FileSystem.GetDirectories(ruta_directorio, FileIO.SearchOption.SearchTopLevelOnly)
            archivo = My.Computer.FileSystem.GetDirectoryInfo(carpeta).Name

            My.Application.DoEvents()

            ' actualizar is later passed as the child's recatalogar, so newly created chapters are
            ' filled without searching, while matched ones keep matching their own subfolders.
            actualizar = False
            If recatalogar Then
                ' Matches the folder name against textocorto or info, but only among this
                ' concept's direct children, so a match elsewhere in the tree is ignored.
                sql = "SELECT idx FROM Conceptos WHERE [textocorto]=? OR [info]=?"
                command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
                command.Parameters.AddWithValue("@textocorto", archivo)
                command.Parameters.AddWithValue("@info", archivo)
                dataadapter = New OleDb.OleDbDataAdapter(command)
                dataset = New DataSet
                dataadapter.Fill(dataset, "Conceptos")
                filter = New DataView(dataset.Tables("Conceptos"))
                i = 0
                encontrado = False
                While i < filter.Count And Not encontrado
                    idx_filter = filter.Item(i).Item("idx")
                    For j = 0 To con_desc.numeroHijos - 1
                        idx_partida = con_desc.data_view.Item(j).Item("hijo")
                        If idx_partida = idx_filter Then
                            encontrado = True
                            actualizar = True
                            concepto = pmt_padre.Concepto(idx_filter)
                            Exit For
                        End If
                    Next
                    i += 1
                End While
            End If

            If Not actualizar Then
                ' Root level: codes FP01, FP02… skipping ones already in use. The text is the
                ' folder name after its first space, so "03 Fachada" gives "Fachada"; a name with
                ' no space keeps the whole name, because IndexOf returns -1.
                If idx = 0 Or cod_padre = "0" Then
                    Do While pmt_padre.ExisteConcepto("FP" + Format(nume, "00"))
                        nume += 1
                    Loop
                    codigo = "FP" + Format(nume, "00")
                    '
                    texto_corto = archivo.Substring(archivo.IndexOf(" ") + 1).Trim
                Else
                    ' Below the root the code is the parent's code plus two digits, e.g. "C02"
                    ' gives "C0201", "C0202"…, and the folder name is kept whole as the text.
                    Do While pmt_padre.ExisteConcepto(cod_padre & Format(nume, "00"))
                        nume += 1
                    Loop
                    codigo = cod_padre & Format(nume, "00")
                    '
                    texto_corto = archivo
                End If
                'Crea un nuevo Concepto
                idx_concepto = pmt_padre.CrearNuevoConcepto()
                concepto = pmt_padre.Concepto(idx_concepto)
                concepto.SetDataString("codigo", codigo)

                concepto.SetDataString("textocorto", texto_corto)
                ' "tags" keeps the folder name, which SincronizarCarpeta later compares with
                ' textocorto to detect renamed chapters.
                concepto.SetDataString("tags", archivo)
                concepto.SetDataString("esCap", True)

                ' A folder that has subfolders marks the new chapter as containing subchapters.
                If My.Computer.FileSystem.GetDirectoryInfo(carpeta).GetDirectories.Length > 0 Then
                    concepto.SetDataString("conSC", True)
                End If

                'Crea una nueva Partida
                posicion_partida = CInt(num_hijos + 1)
                Dim idx_partida_aux As Long
                idx_partida_aux = pmt_padre.CrearNuevaPartida(idx, idx_concepto, posicion_partida)
                num_hijos += 1
                If recatalogar Then
                    MessageBox.Show("Nuevo concepto: " + codigo + " " + texto_corto, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Moves on so the next folder tries the next number; existing codes are still
                ' skipped by the loop above.
                nume += 1
            End If
            ' Descender al siguiente subdirectorio
            '
            concepto.AgregarDirectorioImagenes(carpeta, actualizar)
            '
            My.Application.DoEvents()
        Next

        ' The root has no row and no folder of its own, so files are attached only for real
        ' concepts; "adjuntos" is cleared first.
        If idx <> 0 Then
            ' VISOR FIGURAS Y FACTURAS ABIERTAS EN EL PMT
            nume = 0
            texto_corto = GetDataString("textocorto")
            ' Adjunta cómo imágenes los archivos
            '
            SetDataString("adjuntos", "")
            For Each carpeta As String In My.Computer.FileSystem.GetFiles(ruta_directorio, FileIO.SearchOption.SearchTopLevelOnly)
                referencias = My.Computer.FileSystem.GetFileInfo(carpeta).Name
                ' Thumbs.db is skipped; any other file that is not one of the listed image types
                ' is reported but not attached.
                If referencias <> "Thumbs.db" Then
                    frmMain.txtInfo.Text = carpeta.Replace(pmt.rutaAdjuntos, "").Replace("\", " \ ")
                    If referencias.Contains(".") Then extension = referencias.ToLower.Substring(referencias.LastIndexOf(".")) Else extension = ""
                    If extension = ".jpg" Or extension = ".gif" Or extension = ".bmp" Or extension = ".png" Or extension = ".tif" Or extension = ".ico" Or extension = ".jpeg" Then
                        titulo = texto_corto.Replace(" ", "-") + "." + nume.ToString
                        nume += 1
                        destino = pmt_padre.rutaAdjuntos + "\" + idx.ToString + "\" + referencias
                        If Not ExisteArchivo(destino) Then Debug.Print("")
                        AñadirArchivoAdjunto(idx, carpeta, nume, titulo, "")
                    Else
                        MessageBox.Show("Imagen no reconocida: " + carpeta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                My.Application.DoEvents()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Chapters only recurse into their children and keep their own links. Items delete all their
    ''' breakdown rows straight in the database, bypassing the DataSet and the undo log.
    ''' </summary>
    Sub EliminarDescomposiciones()

        If esCapitulo() Then
            Dim con_desc As clsDescomposicion
            Dim idx_hijo As Long
            Dim concepto As clsConcepto
            Dim i As Integer

            ' Eliminar todos los elementos que dependan
            '
            con_desc = Descomposicion()
            For i = 0 To con_desc.numeroHijos - 1
                idx_hijo = con_desc.data_view.Item(i).Item("hijo")
                concepto = pmt_padre.Concepto(idx_hijo)
                concepto.EliminarDescomposiciones()
                My.Application.DoEvents()
            Next
        Else
            pmt_padre.Ejecutar("DELETE * FROM Descomposiciones WHERE [padre]=" & idx)
        End If

    End Sub


    ''' <summary>
    ''' Walks down through chapters and hands every item to its decomposition, so only item
    ''' breakdowns are renamed.
    ''' </summary>
    Sub RenombrarElementosUnitarios()
        Dim con_desc As clsDescomposicion
        Dim concepto As clsConcepto

        ' Renombra los elementos unitarios de la descomposición
        '
        con_desc = Descomposicion()
        If esCapitulo() Then
            Dim idx_hijo As Long
            Dim i As Integer

            ' Renombra los elementos unitarios de cada hijo
            '
            For i = 0 To con_desc.numeroHijos - 1
                idx_hijo = con_desc.data_view.Item(i).Item("hijo")
                concepto = pmt_padre.Concepto(idx_hijo)
                concepto.RenombrarElementosUnitarios()
                My.Application.DoEvents()
            Next
        Else
            con_desc.RenombrarElementosUnitarios()
        End If
    End Sub


    ''' <summary>
    ''' Chapters recurse, adding the child's code and a backslash to ruta_carpeta. Items go through
    ''' their attachments: a file with a url is downloaded into its owner's folder if missing and
    ''' then re-added through AñadirArchivoAdjunto at position 0.
    ''' </summary>
    Sub GenerarAA(ByVal ruta_carpeta As String)
        Dim command As OleDb.OleDbCommand
        Dim sql, ruta, archivo, carpeta, descarga, codigo As String
        Dim concepto As clsConcepto
        Dim con_desc As clsDescomposicion
        Dim id_referencia, idx_concepto As Long
        Dim i As Integer
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim filter As DataView
        Dim titulo As String

        ' Genera los archivos AA del concepto y de los hijos
        ' partiendo del capítulo
        '
        If esCapitulo() Then
            con_desc = Descomposicion()
            For i = 0 To con_desc.numeroHijos - 1
                idx_concepto = con_desc.data_view.Item(i).Item("hijo")
                concepto = pmt_padre.Concepto(idx_concepto)
                codigo = concepto.GetDataCodigo
                concepto.GenerarAA(ruta_carpeta + codigo + "\")
                My.Application.DoEvents()
            Next
        Else
            sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx & " ORDER BY [posicion]"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            dataadapter = New OleDb.OleDbDataAdapter(command)
            dataset = New DataSet
            dataadapter.Fill(dataset, "Adjuntos")
            filter = New DataView(dataset.Tables("Adjuntos"))
            For i = 0 To filter.Count - 1
                id_referencia = filter.Item(i).Item("id_referencia")
                archivo = filter.Item(i).Item("nombre_archivo")
                titulo = filter.Item(i).Item("titulo")
                ' Observation rows ("#") have no file; rows with an empty url are left as they
                ' are.
                If titulo <> "#" Then
                    ruta = pmt_padre.rutaAdjuntos + "\" + id_referencia.ToString
                    carpeta = ruta + "\" + archivo

                    descarga = filter.Item(i).Item("url")
                    If descarga <> "" Then
                        If Not ExisteArchivo(carpeta) Then
                            DescargarArchivo(descarga, carpeta)
                            AñadirArchivoAdjunto(id_referencia, carpeta, 0, titulo, "")
                        Else
                            AñadirArchivoAdjunto(id_referencia, carpeta, 0, titulo, "")
                        End If
                    End If
                    '
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Matches each subfolder to a direct child by textocorto or tags. If the chapter's text no
    ''' longer equals its stored tags, the folder is renamed to the text and tags updated, then the
    ''' child's own subfolders are processed with the same rules.
    ''' </summary>
    Sub SincronizarCarpeta(ByVal ruta_directorio As String)
        Dim command As OleDb.OleDbCommand
        Dim sql, cod_padre, codigo, archivo, ruta As String
        Dim concepto As clsConcepto = Nothing
        Dim idx_concepto, idx_partida, idx_filter As Long
        Dim i, nume As Integer
        Dim texto_corto, referencias As String
        Dim con_desc As clsDescomposicion
        Dim filter As DataView
        Dim encontrado As Boolean
        Dim dataset As DataSet
        Dim dataadapter As OleDb.OleDbDataAdapter
        Dim num_hijos As String

        ' Recorre las carpetas de segundo nivel
        ' para sincronizar
        '
        cod_padre = ""
        referencias = ""
        con_desc = Descomposicion()
        num_hijos = con_desc.numeroHijos
        nume = 1
        If idx <> 0 Then
            cod_padre = GetDataCodigo()
            referencias = GetDataString("tags")
        End If
        For Each carpeta As String In My.Computer.FileSystem.GetDirectories(ruta_directorio, FileIO.SearchOption.SearchTopLevelOnly)
            archivo = My.Computer.FileSystem.GetDirectoryInfo(carpeta).Name
            ruta = carpeta
            '
            frmMain.txtInfo.Text = cod_padre & "." & archivo
            My.Application.DoEvents()
            '
            sql = "SELECT idx FROM Conceptos WHERE [textocorto]=? OR [tags]=?"
            command = New OleDb.OleDbCommand(sql, pmt_padre.cnn)
            command.Parameters.AddWithValue("@textocorto", archivo)
            command.Parameters.AddWithValue("@tags", archivo)
            dataadapter = New OleDb.OleDbDataAdapter(command)
            dataset = New DataSet
            dataadapter.Fill(dataset, "Conceptos")
            filter = New DataView(dataset.Tables("Conceptos"))
            i = 0
            encontrado = False
            While i < filter.Count And Not encontrado
                idx_filter = filter.Item(i).Item("idx")
                For j = 0 To con_desc.numeroHijos - 1
                    idx_partida = con_desc.data_view.Item(j).Item("hijo")
                    If idx_partida = idx_filter Then
                        encontrado = True
                        concepto = pmt_padre.Concepto(idx_filter)

                        ' Determina si el concepto cambió de nombre
                        '
                        Dim txtcorto As String = concepto.GetDataTextoCorto
                        Dim Ltag As String = concepto.GetDataString("tags")
                        ' A difference between text and tags means the chapter was renamed since
                        ' the folder was last synchronised.
                        If txtcorto <> Ltag Then
                            Try
                                ruta = My.Computer.FileSystem.GetParentPath(carpeta) + "\" + txtcorto
                                ' A rename that only changes letter case goes through an
                                ' intermediate name ending in "aux", since both names point to the
                                ' same folder on a case-insensitive file system.
                                If txtcorto.ToLower = Ltag.ToLower Then
                                    My.Computer.FileSystem.RenameDirectory(carpeta, txtcorto & "aux")
                                    My.Computer.FileSystem.RenameDirectory(carpeta & "aux", txtcorto)
                                Else
                                    My.Computer.FileSystem.RenameDirectory(carpeta, txtcorto)
                                End If
                                concepto.SetDataString("tags", txtcorto)
                            Catch ex As Exception
                                ' If the rename fails, the old path is kept so the recursion below
                                ' still finds the folder.
                                ruta = carpeta
                                MessageBox.Show("Error al renombrar: " & carpeta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End Try
                        End If
                        Exit For
                    End If
                Next
                i += 1
            End While
            ' A folder with no matching child is reported and not descended into; matched folders
            ' recurse with the path after any rename.
            If Not encontrado Then
                MessageBox.Show("Error buscando el directorio: " + vbCrLf + carpeta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                concepto.SincronizarCarpeta(ruta)
            End If
            '
            ' Descender al siguiente subdirectorio
            '
            My.Application.DoEvents()
        Next
    End Sub

End Class
