' Handles a change to the child code of a decomposition line in the budget grid. The new code is
' matched against a concept already in this budget, then one in the price base db_pmt; otherwise
' it is treated as a brand-new code. The line is then repointed or the concept renamed, and usage
' counts, formula references, prices and depths are updated. Each rejection undoes the grid edit
' through frmMain's undo item, calls NuevoCambio, re-enables the grid and shows a message.
' CopiarDescomposicion duplicates a concept's child lines under another concept when a changed
' code must become a separate concept. Both depend on shared module state such as cnn,
' permitir_mezclar and the forms.
Option Strict Off
Option Explicit On

Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports System.Threading.Thread

Partial Public Class clsPMTv8

    ''' <summary>
    ''' anterior is the code the line had before the edit, empty when a new line was just inserted,
    ''' and nuevo is the typed code. The result is written into the Partidas/Conceptos objects and
    ''' saved through UpdateDataSet; nothing is returned.
    ''' </summary>
    Public Sub SetCodigoHijo(ByVal id_partida As Long, ByVal anterior As String, ByVal nuevo As String)
        Dim crear_nueva As Boolean = False
        Dim partidaActual As clsPartida = Me.Partida(id_partida)
        Dim id_padre As Long = partidaActual.GetDataLong("padre")
        Dim padre As clsConcepto = Me.Concepto(id_padre)
        Dim id_hijo As Long = partidaActual.GetDataLong("hijo")
        Dim hijo As clsConcepto = Me.Concepto(id_hijo)
        Dim posicion As Integer = partidaActual.GetDataPosicion

        ' The price base is consulted only when nuevo is not already a concept of this budget.
        Dim objBase As clsPMTv8 = db_pmt
        Dim nuevoHijo As clsConcepto = Nothing
        Dim esNuevo As Boolean
        Dim yaExiste As Boolean
        ' existe is reused below: first for "code exists here", then for "existing concept is a
        ' chapter", then for the user's Yes to importing a base chapter.
        Dim existe As Boolean = Me.ExisteConcepto(nuevo)
        Dim esCapitulo As Boolean
        Dim contieneSubcapitulos As Boolean

        If existe Then
            esNuevo = False
            nuevoHijo = Concepto(nuevo)

            ' From here existe is true only when the matched concept is a chapter, which selects
            ' the duplicate-chapter check.
            existe = nuevoHijo.esCapitulo
            If existe Then 'el nuevo concepto es un capítulo
                'no están permitidos capítulos duplicados
                If Not Me.esBasePrecios And Not agregando_bc3 Then
                    ' A duplicate chapter is refused only in a normal budget. When this object is
                    ' the price base, or a BC3 import is running, the code falls through and links
                    ' to the existing chapter.
                    frmMain.mnuEditUndo.PerformClick()
                    NuevoCambio("frmGrid1")
                    frmMain.mnuEditUndo.PerformClick()
                    frmGrid1.FlexGrid.Enabled = True
                    MessageBox.Show("El código introducido corresponde a un capítulo que ya existe.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                ' A non-chapter concept cannot hang directly from the root (padre 0).
                If id_padre = 0 Then
                    MessageBox.Show("No puede introducir partidas en el nivel raíz." & vbCrLf & "Cree primero un capítulo (p.e. C01), baje de nivel e inserte la partida.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    frmMain.mnuEditUndo.PerformClick()
                    NuevoCambio("frmGrid1")
                    frmMain.mnuEditUndo.PerformClick()
                    frmGrid1.FlexGrid.Enabled = True
                    Exit Sub
                End If
                'no puede insertar una partida dentro de un supercapítulo
                If Not (permitir_mezclar) And padre.contieneSubcapitulos Then
                    ' This rejection applies when mixing is off and the parent already holds
                    ' subchapters, so a plain line cannot sit among subchapters.
                    frmMain.mnuEditUndo.PerformClick()
                    NuevoCambio("frmGrid1")
                    frmMain.mnuEditUndo.PerformClick()
                    frmGrid1.FlexGrid.Enabled = True
                    MessageBox.Show("Está intentando introducir una partida dentro de un supercapítulo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
            ' On insertion the line pointed at a concept with no code yet. That concept is removed
            ' because the line will be repointed to the existing one; failures in Eliminar are
            ' ignored.
            Try
                If anterior = "" Then hijo.Eliminar()
            Catch ex As Exception

            End Try
        Else
            'comprobamos si el concepto existe en la BASE DE PRECIOS
            If objBase.ExisteConcepto(nuevo) Then 'el nuevo hijo ya es un concepto de la BASE DE PRECIOS
                esNuevo = False
                ' The concept is looked up in the base, not in this budget; it is only copied in
                ' further below when esNuevo stays False.
                Dim conceptoBase As clsConcepto = objBase.Concepto(nuevo)
                'comprobar que no está intentando copiar un capítulo en otro que ya contiene subcapítulos
                If conceptoBase.esCapitulo Then
                    ' Yes means the whole base chapter will be downloaded. No turns the edit into
                    ' a plain new code that reuses the line's current concept and its flags.
                    existe = MessageBox.Show("El código " & nuevo & " es un capítulo de la base de precios." & vbCrLf & "Si contínua insertará todas las partidas del capítulo en su obra" & vbCrLf & "(esta opción no es recomendable para presupuestos) ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                    If existe Then
                        If Not (id_padre = 0) Then
                            ' When mixing is off, a chapter may only go under a parent that
                            ' already contains subchapters; a parent holding plain lines rejects
                            ' it.
                            If Not (permitir_mezclar) AndAlso Not padre.contieneSubcapitulos Then
                                frmMain.mnuEditUndo.PerformClick()
                                NuevoCambio("frmGrid1")
                                frmMain.mnuEditUndo.PerformClick()
                                frmGrid1.FlexGrid.Enabled = True
                                MessageBox.Show("No puede introducir un capítulo dentro de otro que contiene partidas.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        End If
                    Else
                        esNuevo = True
                        conceptoBase = Nothing
                        esCapitulo = hijo.esCapitulo
                        contieneSubcapitulos = hijo.contieneSubcapitulos
                        nuevoHijo = hijo
                    End If
                Else
                    If id_padre = 0 Then
                        MessageBox.Show("No puede introducir partidas en el nivel raíz." & vbCrLf & "Cree primero un capítulo (p.e. C01), baje de nivel e inserte la partida.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        frmMain.mnuEditUndo.PerformClick()
                        NuevoCambio("frmGrid1")
                        frmMain.mnuEditUndo.PerformClick()
                        frmGrid1.FlexGrid.Enabled = True
                        Exit Sub
                    End If
                    'no está permitido mezclar conceptos en el rama
                    If Not (permitir_mezclar) And Me.Concepto(id_padre).contieneSubcapitulos Then
                        MessageBox.Show("No puede introducir una partida como subcapítulo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        frmMain.mnuEditUndo.PerformClick()
                        NuevoCambio("frmGrid1")
                        frmMain.mnuEditUndo.PerformClick()
                        frmGrid1.FlexGrid.Enabled = True
                        Exit Sub
                    End If
                End If

                If Not esNuevo Then
                    ' Download path: DescargarConcepto copies the base concept into this budget
                    ' with a 0-100 progress range, and it is then fetched again by code.
                    ' dp_comparadas is cleared before the call.
                    frmMain.IniciarBarraProgreso(100)

                    Try
                        If anterior = "" Then hijo.Eliminar()
                    Catch ex As Exception

                    End Try

                    dp_comparadas = ""
                    Me.DescargarConcepto(objBase, nuevo, nuevo, 0, 100)
                    nuevoHijo = Me.Concepto(nuevo)
                    frmMain.DesactivarBarraProgreso()
                    ' crear_nueva marks the concept as coming from the base. It suppresses
                    ' Sumar1Aparicion on insertion and picks the "transferred from base" message
                    ' on replacement.
                    crear_nueva = True
                End If

            Else
                esNuevo = True
                ' A code containing # is taken as a chapter. Its subchapter flag starts equal to
                ' permitir_mezclar, so without mixing the new chapter begins as one holding plain
                ' lines.
                If nuevo.Contains("#") Then
                    If Not (id_padre = 0) AndAlso Not (permitir_mezclar) AndAlso Not padre.contieneSubcapitulos Then
                        frmMain.mnuEditUndo.PerformClick()
                        NuevoCambio("frmGrid1")
                        frmMain.mnuEditUndo.PerformClick()
                        frmGrid1.FlexGrid.Enabled = True
                        MessageBox.Show("No puede introducir un capítulo dentro de otro que contiene partidas.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    'damos por hecho que si contiene el caracter # se trata de un capítulo
                    esCapitulo = True
                    contieneSubcapitulos = permitir_mezclar
                Else
                    ' Otherwise the current concept keeps its chapter/subchapter flags. Because
                    ' nuevoHijo is hijo, a new code renames the line's own concept in place.
                    esCapitulo = hijo.esCapitulo
                    contieneSubcapitulos = hijo.contieneSubcapitulos
                End If

                nuevoHijo = hijo
            End If
        End If

        ' Line and parent are fetched again so later writes use objects obtained after any
        ' Eliminar or DescargarConcepto above.
        partidaActual = Me.Partida(id_partida)
        padre = Me.Concepto(id_padre)
        If anterior = "" Then
            'se ha insertado una nueva partida,
            ' no había ningún código referenciado en la descomposición
            If esNuevo Then
                ' New code on a fresh line: the line's own concept simply receives the code and
                ' flags; no repointing is needed.
                nuevoHijo.SetDataString("codigo", nuevo)
                nuevoHijo.SetDataBoolean("esCap", esCapitulo)
                nuevoHijo.SetDataBoolean("conSC", contieneSubcapitulos)
            Else
                'el nuevo código ya existía, hay que encontrar su identificador y actualizar su posición
                Dim new_id As Long = nuevoHijo.GetDataLong("idx")

                ' Existing code on a fresh line: the line is repointed to the existing concept and
                ' the change is saved before the cycle test. A rejection after saving therefore
                ' relies on the undo sequence to revert it.
                partidaActual.SetDataLong("hijo", new_id)
                If Not crear_nueva Then nuevoHijo.Sumar1Aparicion()

                Me.UpdateDataSet("Descomposiciones")

                ' Chapters skip the cycle test; for other concepts ExisteEstructuraCiclica checks
                ' whether new_id under id_padre would make the concept its own descendant.
                If Not nuevoHijo.esCapitulo Then
                    If Me.ExisteEstructuraCiclica(id_padre, new_id) Then
                        frmMain.mnuEditUndo.PerformClick()
                        NuevoCambio("frmGrid1")
                        frmMain.mnuEditUndo.PerformClick()
                        frmGrid1.FlexGrid.Enabled = True
                        MessageBox.Show("No es posible insertar aquí el concepto " & nuevo & vbCrLf & " ya que se crearía una estructura cíclica.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
            End If
        Else
            'y aqui se hace lo que tenga que hacerse si se ha cambiado un partida
            hijo = Me.Concepto(id_hijo)

            'controlar si se está haciendo el reemplazo de forma intencionada
            If (cambio_capitulo) Then
                ' When cambio_capitulo is set, the user must confirm; answering No reverts the
                ' edit.
                If MessageBox.Show("Atención: Va a modificar un código. ¿Desea continuar?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    frmMain.mnuEditUndo.PerformClick()
                    NuevoCambio("frmGrid1")
                    frmMain.mnuEditUndo.PerformClick()
                    frmGrid1.FlexGrid.Enabled = True
                    Exit Sub
                End If
            End If

            ' yaExiste decides scope. If this parent has more than one line pointing at the old
            ' child, it is False and only this line changes. Otherwise it is True, unless the old
            ' child is used elsewhere, confPreguntarReemp is "SI" and the user refuses. Example:
            ' old child in 3 lines under different parents with the setting at its "NO" default,
            ' so yaExiste is True and all 3 follow.
            Me.UpdateDataSet("Descomposiciones")
            'comprobación de si el concepto referenciado se une a una partida del presupuesto ya existente
            Dim sql As String = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [padre]=" & id_padre & " AND [hijo]=" & id_hijo
            Dim cmd As New OleDb.OleDbCommand(sql, cnn)
            If CInt(cmd.ExecuteScalar) > 1 Then 'si está en más de una partida
                yaExiste = False
            Else
                yaExiste = True

                'pregunta si reemplazar el código en las demás partidas
                sql = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & id_hijo
                cmd = New OleDb.OleDbCommand(sql, cnn)
                If CInt(cmd.ExecuteScalar) > 1 Then 'si está en más de una partida
                    Select Case GetSetting("NORNEDOR", "CfgUser", "confPreguntarReemp", "NO")
                        Case "SI"
                            If MessageBox.Show("El código " & anterior & " aparece más veces en el presupuesto." & vbCrLf & "¿Desea reemplazarlo por el código " & nuevo & "?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then yaExiste = False
                    End Select
                End If
            End If

            ' Global replacement with a new code renames the old concept itself, so every line
            ' referencing it shows the new code. Formula references in measurement and
            ' certification lines are rewritten from anterior to nuevo.
            If yaExiste Then
                If esNuevo Then
                    nuevoHijo.SetDataString("codigo", nuevo)
                    nuevoHijo.SetDataBoolean("esCap", esCapitulo)
                    nuevoHijo.SetDataBoolean("conSC", contieneSubcapitulos)

                    Me.UpdateDataSet("Conceptos")
                    Me.ReemplazarCodigosReferenciasLineasMedicion(anterior, nuevo)
                    Me.ReemplazarCodigosReferenciasLineasCertificacion(anterior, nuevo)
                Else
                    ' Global replacement with an existing concept: every Descomposiciones row that
                    ' referenced the old child is collected from the database and repointed to
                    ' new_id.
                    sql = "SELECT idx FROM Descomposiciones WHERE [hijo]=" & id_hijo
                    cmd = New OleDbCommand(sql, cnn)
                    Dim adp As New OleDbDataAdapter(cmd)
                    Dim ds As New DataSet
                    adp.Fill(ds, "Descomposiciones")
                    Dim dv As New DataView(ds.Tables("Descomposiciones"))

                    'caso de que el concepto ya existiera en el presupuesto, actualizamos las posiciones
                    Dim new_id As Long = nuevoHijo.GetDataLong("idx")

                    'valores para comparar si se actualizan decimales
                    Dim pu As Decimal = hijo.GetDataPrecio
                    ' Unit prices of old and new concept decide whether dependent amounts need
                    ' recalculation.
                    Dim pu2 As Decimal = nuevoHijo.GetDataPrecio

                    For i As Integer = 0 To dv.Count - 1
                        Dim id_partida2 As Long = dv(i)("idx")
                        Dim partida2 As clsPartida = Me.Partida(id_partida2)

                        partida2.SetDataLong("hijo", new_id)

                        ' Example: pu 10, pu2 12. A line with any non-zero quantity gets its
                        ' parent repriced (unless the parent is a chapter) and flagged esNuevo; a
                        ' line with all three quantities at 0 is only repointed.
                        If pu <> pu2 Then
                            'si se cambian precios hay que marcarlos para que se recalculen los importes
                            Dim cant_tipo As Decimal = partida2.GetDataDecimal("cant_tipo")
                            Dim cant_real As Decimal = partida2.GetDataDecimal("cant_real")
                            Dim cant_cert As Decimal = partida2.GetDataDecimal("cant_cert")

                            'comprobación para no afectar a las cantidades
                            If cant_tipo <> 0 Or cant_real <> 0 Or cant_cert <> 0 Then
                                Dim id_padre2 As Long = partida2.GetDataLong("padre")
                                Dim padre2 As clsConcepto = Me.Concepto(id_padre2)
                                If Not padre2.esCapitulo Then
                                    padre2.ActualizarPrecio()
                                End If
                                padre2.SetDataBoolean("esNuevo", True)
                            End If
                        End If
                    Next

                    ' The repointing is saved before the cycle test, so a rejection depends on the
                    ' undo sequence.
                    Me.UpdateDataSet("Descomposiciones")

                    'comprobar estructura cíclica
                    If Me.ExisteEstructuraCiclica(id_padre, new_id) Then
                        frmMain.mnuEditUndo.PerformClick()
                        NuevoCambio("frmGrid1")
                        frmMain.mnuEditUndo.PerformClick()
                        frmGrid1.FlexGrid.Enabled = True
                        MessageBox.Show("No es posible insertar aquí el concepto " & nuevo & vbCrLf & " ya que se crearía una estructura cíclica.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    'de ha reemplazado en conceptos pero aún queda por reemplazar en referencias
                    contiene_referencia_ciclica = False
                    'reemplazo a nivel de liena de medición y certificación
                    Me.ReemplazarCodigosReferenciasLineasMedicion(anterior, nuevo)
                    Me.ReemplazarCodigosReferenciasLineasCertificacion(anterior, nuevo)

                    If contiene_referencia_ciclica Then
                        frmMain.mnuEditUndo.PerformClick()
                        NuevoCambio("frmGrid1")
                        frmMain.mnuEditUndo.PerformClick()
                        frmGrid1.FlexGrid.Enabled = True
                        MessageBox.Show("El cambio de código implica una referencia cíclica en una fórmula.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    'actualizar uso
                    nuevoHijo = Me.Concepto(new_id)
                    nuevoHijo.ActualizarUso()

                    If pu <> pu2 Then
                        nuevoHijo.SetDataBoolean("esNuevo", True)
                        Me.ActualizarPresupuesto()
                    End If

                    hijo.Eliminar()
                End If
            Else
                'en esta parte se controla la elección: copiar del presupuesto/sustituir por elemento de base
                If esNuevo Then
                    ' Single-line change with a new code: a separate concept is created, copying
                    ' the old one's texts, price, flags, type, info and format. Depth starts at 0,
                    ' attachments are empty and usage is 1. The old decomposition is duplicated
                    ' under it and only this line is repointed.
                    Dim id_nuevo As Long = Me.CrearNuevoConcepto
                    nuevoHijo = Me.Concepto(id_nuevo)
                    'ponemos los mismos datos que hijo, lo copiamos
                    Dim conceptoNuevo As clsConcepto = nuevoHijo
                    conceptoNuevo.datos.codigo = nuevo
                    conceptoNuevo.datos.ud = hijo.GetDataUnidades
                    conceptoNuevo.datos.textocorto = hijo.GetDataTextoCorto
                    conceptoNuevo.datos.resumen = hijo.GetDataString("resumen")
                    conceptoNuevo.datos.textolargo = hijo.GetDataTextoLargo
                    conceptoNuevo.datos.precio = hijo.GetDataPrecio
                    conceptoNuevo.datos.es_capitulo = hijo.esCapitulo
                    conceptoNuevo.datos.contiene_subcapitulos = hijo.contieneSubcapitulos
                    conceptoNuevo.datos.tipo = hijo.GetDataTipo
                    conceptoNuevo.datos.profundidad = 0
                    conceptoNuevo.datos.adjuntos = ""
                    conceptoNuevo.datos.info = hijo.GetDataString("info")
                    conceptoNuevo.datos.formato = hijo.GetDataString("formato")
                    conceptoNuevo.datos.uso = 1
                    nuevoHijo.SetDatos()

                    Me.CopiarDescomposicion(id_hijo, id_nuevo)
                    partidaActual.SetDataLong("hijo", id_nuevo)
                    Me.UpdateDataSet("Descomposiciones")
                Else
                    ' Single-line change to an existing concept: the old decomposition is not
                    ' carried over, and the message says whether the target came from the base or
                    ' was already in the budget.
                    If crear_nueva Then
                        MessageBox.Show("Se ha tranferido la partida desde la base de precios, " & vbCrLf & "descartando la descomposición de la partida " & anterior & ".", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        'el concepto de base de datos ya de partida hay que eliminarlo porque ya existía
                        MessageBox.Show("La partida introducida ya pertenecía al presupuesto, " & vbCrLf & "por tanto se descarta la descomposición anterior.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    Dim new_id As Long = nuevoHijo.GetDataLong("idx")
                    partidaActual.SetDataLong("hijo", new_id)
                    ' Only this line is repointed, so the old concept stays in use by its other
                    ' lines.
                    Me.UpdateDataSet("Descomposiciones")

                    'valores para comparar si se actualizan decimales
                    Dim pu As Decimal = hijo.GetDataPrecio
                    Dim pu2 As Decimal = nuevoHijo.GetDataPrecio

                    ' A price difference flags the new concept and refreshes the budget so amounts
                    ' using it are recalculated.
                    If pu <> pu2 Then
                        'si se cambian precios hay que marcarlos para que se recalculen los importes
                        nuevoHijo.SetDataBoolean("esNuevo", True)

                        Me.ActualizarPresupuesto()
                    End If
                End If

                'ACTUALIZAR USO
                sql = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE [hijo]=" & id_hijo
                ' The old concept's usage is recounted from the database after the repointing; at
                ' 0 no line refers to it, so it is deleted.
                cmd = New OleDbCommand(sql, cnn)
                Dim uso As Integer = cmd.ExecuteScalar

                hijo.SetDataInteger("uso", uso)
                If uso = 0 Then
                    hijo.Eliminar()
                End If
            End If
        End If


        ' Percentage concepts affect their parent's price, so the parent is repriced (unless it is
        ' a chapter), flagged esNuevo and the budget refreshed.
        frmMain.ActivarBarraProgreso()

        'esta actualización aplica si se está introduciendo un porcentaje
        If nuevoHijo.esPorcentaje Then
            ' el prepuesto es el nuevoHijo
            If Not padre.esCapitulo Then
                padre.ActualizarPrecio()
            End If

            padre.SetDataBoolean("esNuevo", True)
            Me.ActualizarPresupuesto()
        End If

        frmMain.Cursor = Cursors.WaitCursor
        ' Depth is maintained only in a budget, not in the price base. A root child gets depth 1;
        ' otherwise depth is raised to parent+1 only if lower. Example: parent depth 2, child 1
        ' becomes 3; a child at 4 stays at 4.
        If Not esBasePrecios Then
            If id_padre = 0 Then
                nuevoHijo.SetProfundidad(1)
            Else
                Dim prof_padre As Integer = padre.GetDataInteger("prof")
                Dim prof_hijo As Integer = nuevoHijo.GetDataInteger("prof")
                If prof_hijo < prof_padre + 1 Then 'la nueva profundidad del hijo debería ser la del padre+1
                    nuevoHijo.SetProfundidad(prof_padre + 1)
                End If
            End If
        End If

        ' Concept changes (codes, flags, depth, usage) are saved once at the end; the cursor and
        ' progress bar are restored only on this path, not on the early exits.
        Me.UpdateDataSet("Conceptos")
        frmMain.Cursor = Cursors.Default
        frmMain.DesactivarBarraProgreso()
    End Sub

    ''' <summary>
    ''' Duplicates every child line of id_origen as a new line of id_destino at the same position,
    ''' copying quantities, factor, amounts, percentage, deviation, modified flag and attachments.
    ''' An empty decomposition copies nothing.
    ''' </summary>
    Public Sub CopiarDescomposicion(ByVal id_origen As Long, ByVal id_destino As Long)
        Dim orig As clsConcepto = Concepto(id_origen)
        Dim dcmp As clsDescomposicion = orig.Descomposicion

        'hay que insertar partidas que referencian al nuevo concepto para cada una de las existentes
        For i As Integer = 0 To dcmp.numeroHijos - 1
            'se busca la nueva posición del hijo
            Dim id_partida As Long = CType(dcmp.data_view.Item(i)("idx"), Long)
            Dim partidaOrig As clsPartida = Me.Partida(id_partida)

            'se suma 1 usos al nuevo concepto
            Dim id_hijo As Long = dcmp.data_view.Item(i)("hijo")
            Dim hijo As clsConcepto = Me.Concepto(id_hijo)
            ' Each child now appears in one more line, so its usage count is raised before the new
            ' line is created.
            hijo.Sumar1Aparicion()

            'se inserta la partida primero en el destino
            Dim pos As Integer = dcmp.data_view.Item(i)("posicion")
            ' CrearNuevaPartida places the copy at the original position value, so the destination
            ' keeps the source order.
            Dim id_partida2 As Long = Me.CrearNuevaPartida(id_destino, id_hijo, pos)

            'con cantidades cambianro el precio obligan a recalcular, por tanto primero se inserta solo la partida
            ' sin cantidades
            Dim partida2 As clsPartida = Me.Partida(id_partida2)
            ' para situar en la nueva línea las cantidades se ponen con posterioridad
            With partida2
                .datos.cantidad_tipo = partidaOrig.GetDataDecimal("cant_tipo")
                .datos.cantidad_real = partidaOrig.GetDataDecimal("cant_real")
                .datos.cantidad_cert = partidaOrig.GetDataDecimal("cant_cert")
                .datos.factor = partidaOrig.GetDataDecimal("factor")
                .datos.importe_tipo = partidaOrig.GetDataDecimal("imp_tipo")
                .datos.importe_real = partidaOrig.GetDataDecimal("imp_real")
                .datos.importe_cert = partidaOrig.GetDataDecimal("imp_cert")
                .datos.porcentaje = partidaOrig.GetDataString("porcentaje")
                .datos.desv_tipo = partidaOrig.GetDataString("desv_tipo")
                .datos.modificado = partidaOrig.GetDataInteger("modificado")
                .datos.adjuntos = partidaOrig.GetDataAdjuntos
            End With
            ' SetDatos writes the filled datos fields back, which is when the copied quantities
            ' and amounts take effect on the new line.
            partida2.SetDatos()
        Next
    End Sub

End Class
