' Opens a budget database through the Jet 4.0 OLE DB provider and brings older files up to the
' current table layout before anything else reads them. The constructor probes each expected table
' and column with a throwaway query. When a probe throws, it adds the missing piece and sets a
' local flag. Once the shared DataSet holds the table structures, it uses those flags to run
' one-off data moves out of the older layout. Next-free idx counters are seeded from each table's
' current maximum, and the connection is kept open in cnn for the other methods of the class.
' LeerObservacionesPMTv6 is one of those data moves.
Imports System.Data.OleDb

Partial Public Class clsPMTv8

    ''' <summary>
    ''' Path actually opened by the connection; names, titles and the attachments folder come from
    ''' rutaOriginal instead.
    ''' </summary>
    Public rutaPresupuesto As String
    Public rutaDirectorio As String
    Public rutaAdjuntos As String
    ''' <summary>
    ''' File name of rutaOriginal including its extension, for example "casa.pm7".
    ''' </summary>
    Public nombrePMT As String
    Public esBasePrecios As Boolean
    Public esCatalogo As Boolean
    Public titulo As String
    Public rutaOriginal As String

    ''' <summary>
    ''' Opened in the constructor and never closed there, so every later query and DataSet fill in
    ''' the class reuses this one connection.
    ''' </summary>
    Public cnn As OleDbConnection
    ''' <summary>
    ''' Shared in-memory copy of the tables, addressed by table name; the constructor registers each
    ''' table in it through FillDataSet.
    ''' </summary>
    Public dataset As New DataSet

    Private da_conceptos As OleDbDataAdapter
    Private da_descomposiciones As OleDbDataAdapter
    Private da_lineas_medicion As OleDbDataAdapter
    Private da_lineas_certificacion As OleDbDataAdapter
    Private da_variables As OleDbDataAdapter
    Private da_incidencias As OleDbDataAdapter
    Private da_otros_datos As OleDbDataAdapter
    Private da_hitos As OleDbDataAdapter
    Private da_deshacer As OleDbDataAdapter
    Private da_plan_tiempos As OleDbDataAdapter
    Private da_busqueda As OleDbDataAdapter
    Private da_adjuntos As OleDbDataAdapter

    Private cb_conceptos As OleDbCommandBuilder
    Private cb_descomposiciones As OleDbCommandBuilder
    Private cb_lineas_medicion As OleDbCommandBuilder
    Private cb_lineas_certificacion As OleDbCommandBuilder
    Private cb_variables As OleDbCommandBuilder
    Private cb_incidencias As OleDbCommandBuilder
    Private cb_otros_datos As OleDbCommandBuilder
    Private cb_hitos As OleDbCommandBuilder
    Private cb_deshacer As OleDbCommandBuilder
    Private cb_plan_tiempos As OleDbCommandBuilder
    Private cb_busqueda As OleDbCommandBuilder
    Private cb_adjuntos As OleDbCommandBuilder

    ''' <summary>
    ''' Next idx to hand to a new row in each table, set in the constructor to one past the table's
    ''' highest idx. For example, a highest idx of 41 gives 42.
    ''' </summary>
    Public idx_conceptos As Long
    Public idx_descomposiciones As Long
    Public idx_lineas_medicion As Long
    Public idx_lineas_certificacion As Long
    Public idx_variables As Long
    Public idx_incidencias As Long
    Public idx_deshacer As Long
    Public idx_adjuntos As Long

    ''' <summary>
    ''' Takes the database path to open and the path whose name and folder identify the budget. The
    ''' two can differ.
    ''' </summary>
    Sub New(ByVal ruta As String, ByVal ruta_original As String)

        Dim cmd As OleDbCommand
        Dim es_nuevo As Boolean
        Dim adjuntos_nuevo As Boolean
        Dim TABLA_OBS As Boolean
        Dim TABLA_PLAN As Boolean
        Dim TABLA_TIPO As Boolean
        Dim trasladar_notas As Boolean = False
        Dim TABLA_HITOS As Boolean = False
        ' When ExisteArchivo reports no file, NuevoPresupuesto is called first, and es_nuevo makes
        ' the version and creation date be written once OtrosDatos is loaded.
        If Not ExisteArchivo(ruta) Then
            es_nuevo = True
            NuevoPresupuesto(ruta)
        End If
        Me.rutaPresupuesto = ruta
        Me.rutaOriginal = ruta_original
        Me.rutaDirectorio = My.Computer.FileSystem.GetFileInfo(ruta_original).Directory.FullName
        ' Strips the extension text to get the attachments path, for example "C:\obras\casa.pm7"
        ' becomes "C:\obras\casa". Replace removes every occurrence of ".pm7" or ".tdb", not only
        ' a trailing one.
        Me.rutaAdjuntos = ruta_original.Replace(".pm7", "").Replace(".tdb", "")
        Me.nombrePMT = System.IO.Path.GetFileName(ruta_original)
        Me.titulo = nombrePMT.Replace(".pm7", "").Replace(".tdb", "")

        cnn = New OleDb.OleDbConnection()
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & _
                    "Data Source=" & ruta
        cnn.Open()
        Dim consulta As String

        ' These four counters are read before any schema probe, so Conceptos, Descomposiciones,
        ' LineasMedicion and LineasCertificacion must already exist when the file is opened.
        consulta = "SELECT MAX(idx) AS max_idx FROM Conceptos"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_conceptos = TLng(cmd.ExecuteScalar.ToString) + 1

        consulta = "SELECT MAX(idx) AS max_idx FROM Descomposiciones"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_descomposiciones = TLng(cmd.ExecuteScalar.ToString) + 1

        consulta = "SELECT MAX(idx) AS max_idx FROM LineasMedicion"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_lineas_medicion = TLng(cmd.ExecuteScalar.ToString) + 1

        consulta = "SELECT MAX(idx) AS max_idx FROM LineasCertificacion"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_lineas_certificacion = TLng(cmd.ExecuteScalar.ToString) + 1

        ' OtrosDatos has to be in the DataSet before GetOtrosDatos and SetOtrosDatos are called
        ' just below.
        Me.FillDataSet("OtrosDatos", "SELECT * FROM OtrosDatos")
        ' A file counts as a price base when the esBasePrecios entry is "SI" or when
        ' codigo_catalogo is non-empty. For example, "NO" with codigo_catalogo "X1" still gives
        ' True. Or evaluates both lookups.
        esBasePrecios = GetOtrosDatos("esBasePrecios", "NO") = "SI" Or GetOtrosDatos("codigo_catalogo", "") <> ""

        If es_nuevo Then

            ' Version is stored as Major.Minor.Build, for example 8.2.140, with the revision
            ' number left out.
            SetOtrosDatos("versionNORNEDOR", My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build)
            SetOtrosDatos("fecha_creacion", Now.ToString)

        End If

        ' Rows carrying the fixed marker value are deleted, and only then is a primary key added
        ' on idx. Both tables share one Try, so a failure in the Conceptos step skips the
        ' Descomposiciones step and is silently ignored.
        Try
            consulta = "SELECT COUNT(*) AS total FROM Conceptos WHERE codigo='################'"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            If TInt(cmd.ExecuteScalar.ToString) > 0 Then
                consulta = "DELETE FROM Conceptos WHERE codigo='################'"
                cmd = New OleDb.OleDbCommand(consulta, cnn)
                cmd.ExecuteNonQuery()
                consulta = "ALTER TABLE Conceptos ADD PRIMARY KEY(idx)"
                cmd = New OleDb.OleDbCommand(consulta, cnn)
                cmd.ExecuteNonQuery()
            End If
            consulta = "SELECT COUNT(*) AS total FROM Descomposiciones WHERE porcentaje='################'"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            If TInt(cmd.ExecuteScalar.ToString) > 0 Then
                consulta = "DELETE FROM Descomposiciones WHERE porcentaje='################'"
                cmd = New OleDb.OleDbCommand(consulta, cnn)
                cmd.ExecuteNonQuery()
                consulta = "ALTER TABLE Descomposiciones ADD PRIMARY KEY(idx)"
                cmd = New OleDb.OleDbCommand(consulta, cnn)
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
        End Try

        ' Schema probe: selecting a missing column makes Jet throw, and the Catch adds that
        ' column. An existing column leaves the table untouched. The same pattern repeats for
        ' every column and table below.
        Try
            consulta = "SELECT fecha FROM Descomposiciones"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Descomposiciones ADD COLUMN fecha DATETIME"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT formula FROM Descomposiciones"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Descomposiciones ADD COLUMN formula TEXT(255)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT condiciones FROM Descomposiciones"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Descomposiciones ADD COLUMN condiciones TEXT(255)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            ' Attempted on every open. Any error, such as a key that is already present, is
            ' swallowed so the constructor carries on.
            consulta = "ALTER TABLE LineasCertificacion ADD PRIMARY KEY(idx)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
        End Try

        Try
            consulta = "SELECT idx FROM CambiosDH"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' Same column layout as HistoricoDeshacer below.
            consulta = "CREATE TABLE CambiosDH ([idx] LONG PRIMARY KEY, [id] INTEGER, [tabla] TEXT(50), [operacion] INTEGER, [campos] LONGTEXT, [subId] INTEGER)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        ' Read only after the probe above, because on an older file CambiosDH may have just been
        ' created.
        consulta = "SELECT MAX(idx) AS max_idx FROM CambiosDH"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_deshacer = TLng(cmd.ExecuteScalar.ToString) + 1

        Try
            consulta = "SELECT idx FROM HistoricoDeshacer"
            cmd = New OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "CREATE TABLE HistoricoDeshacer ([idx] LONG PRIMARY KEY, [id] INTEGER, [tabla] TEXT(50), [operacion] INTEGER, [campos] LONGTEXT, [subId] INTEGER)"
            cmd = New OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        Try
            consulta = "SELECT asociado FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN asociado LONG"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT formato FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN formato LONGTEXT"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT info FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN info LONGTEXT"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT resumen FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN resumen LONGTEXT"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT observaciones FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN observaciones LONGTEXT"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' Set only when observaciones is newly added, meaning the file still keeps
            ' observations inside the adjuntos text. Later it triggers LeerObservacionesPMTv6.
            TABLA_OBS = True
        End Try

        Try
            consulta = "SELECT referencia FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN referencia TEXT(45)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT acta_pc FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN acta_pc INTEGER"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT fecha_dp FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN fecha_dp DATETIME"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        Try
            consulta = "SELECT norma FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN norma TEXT(255)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        Try
            consulta = "SELECT tags FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN tags TEXT(255)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT visitas FROM Conceptos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Conceptos ADD COLUMN visitas LONG"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try

        Try
            consulta = "SELECT notas FROM Descomposiciones"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' Set when notas already exists. Together with the cc1 probe, any successful probe
            ' makes TrasladarNotas run at the end of the constructor.
            trasladar_notas = True
        Catch ex As Exception
            ' Jet accepts a comma list in one ADD COLUMN, so all six columns are added in a single
            ' statement.
            consulta = "ALTER TABLE Descomposiciones ADD COLUMN notas LONGTEXT, cg1 INTEGER, cg2 INTEGER, cg3 INTEGER, texto1 TEXT(255), texto2 TEXT(255)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        Try
            consulta = "SELECT cc1 FROM Descomposiciones"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            trasladar_notas = True
        Catch ex As Exception
            consulta = "ALTER TABLE Descomposiciones ADD COLUMN cc1 TEXT(255), cc2 TEXT(255), cc3 TEXT(255), cc4 TEXT(255), cg4 INTEGER"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        Try
            consulta = "SELECT capitulo FROM Hitos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Hitos ADD COLUMN capitulo LONG"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' Either Hitos column being newly added sets TABLA_HITOS, which later runs
            ' LeerHitosPMTv6.
            TABLA_HITOS = True
        End Try
        Try
            consulta = "SELECT posicion FROM Hitos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE Hitos ADD COLUMN posicion INTEGER"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            TABLA_HITOS = True
        End Try

        Try
            consulta = "SELECT idx FROM Variables"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "CREATE TABLE Variables ([idx] LONG PRIMARY KEY, [id_concepto] LONG, [nombre] TEXT(10), [titulo] TEXT(50), [valores] LONGTEXT, [dimension] TEXT(50))"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        ' Seeded after the Variables probe so a freshly created table is already there to query.
        consulta = "SELECT MAX(idx) AS max_idx FROM Variables"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_variables = TLng(cmd.ExecuteScalar.ToString) + 1

        Try
            consulta = "SELECT id_concepto FROM PlanTiempos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "CREATE TABLE PlanTiempos ([id_concepto] LONG PRIMARY KEY, [fecha_inicio] TEXT(10), [duracion_inicio] TEXT(255), [fecha_reanudacion] TEXT(10), [duracion_reanudacion] TEXT(255), [duracionP_real] TEXT(255), [duracionP_tipo] TEXT(255))"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' Triggers LeerPlanTiemposPMTv6 later, followed by a reload of PlanTiempos.
            TABLA_PLAN = True
        End Try

        Try
            consulta = "SELECT idx FROM IncidenciasPC"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "CREATE TABLE IncidenciasPC ([idx] LONG PRIMARY KEY, [id_concepto] LONG, [id_partida] LONG, [posicion] INTEGER, [texto] TEXT(150), [cantidad] TEXT(255), [precio] TEXT(255), [importe] TEXT(255))"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        End Try
        Try
            consulta = "SELECT texto FROM IncidenciasPC"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "ALTER TABLE IncidenciasPC ADD COLUMN texto TEXT(150)"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' This also raises TABLA_HITOS, so adding the texto column to IncidenciasPC leads to
            ' LeerHitosPMTv6 as well.
            TABLA_HITOS = True
        End Try
        consulta = "SELECT MAX(idx) AS max_idx FROM IncidenciasPC"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_incidencias = TLng(cmd.ExecuteScalar.ToString) + 1

        Try
            consulta = "SELECT idx FROM Entidades"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            consulta = "CREATE TABLE Entidades ([idx] LONG PRIMARY KEY, [codigo] TEXT(20), [resumen] TEXT(255), [nombre] TEXT(255), [tipo] TEXT(1), [subnombre] TEXT(255), [direccion] TEXT(255), [cp] TEXT(5), [localidad] TEXT(255), [provincia] TEXT(50), [pais] TEXT(30), [telefono] TEXT(20), [fax] TEXT(20), [persona_contacto] TEXT(255), [cif] TEXT(10), [web] TEXT(255), [email] TEXT(255))"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' A newly created Entidades table is what later triggers CorregirPorcentajes.
            TABLA_TIPO = True
        End Try

        Try
            consulta = "SELECT idx FROM Adjuntos"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' A newly created Adjuntos table later triggers ConvertirAdjuntos, after the DataSet
            ' has been primed.
            adjuntos_nuevo = True
            consulta = "CREATE TABLE Adjuntos ([idx] LONG PRIMARY KEY, [id_concepto] LONG, [id_referencia] LONG, [nombre_archivo] TEXT(255), [titulo] TEXT(255), [posicion] INTEGER, [url] TEXT(255), [fecha] DATETIME, [md5] TEXT(32))"
            cmd = New OleDb.OleDbCommand(consulta, cnn)
            cmd.ExecuteNonQuery()
            ' Indexes on id_concepto and md5 are built only when the table is created here, never
            ' for an existing Adjuntos table.
            Ejecutar("CREATE INDEX 'idxconcepto' ON Adjuntos(id_concepto)")
            Ejecutar("CREATE INDEX 'idxmd5' ON Adjuntos(md5)")
        End Try
        consulta = "SELECT MAX(idx) AS max_idx FROM Adjuntos"
        cmd = New OleDb.OleDbCommand(consulta, cnn)
        Me.idx_adjuntos = TLng(cmd.ExecuteScalar.ToString) + 1


        ' Filtering on idx 0 loads each table's columns into the DataSet plus at most the row with
        ' idx 0. Hitos and PlanTiempos are loaded in full.
        FillDataSet("Conceptos", "SELECT * FROM Conceptos WHERE [idx]=0")
        FillDataSet("Descomposiciones", "SELECT * FROM Descomposiciones WHERE [idx]=0")
        FillDataSet("LineasMedicion", "SELECT * FROM LineasMedicion WHERE [idx]=0")
        FillDataSet("LineasCertificacion", "SELECT * FROM LineasCertificacion WHERE [idx]=0")
        FillDataSet("Variables", "SELECT * FROM Variables WHERE [idx]=0")
        FillDataSet("IncidenciasPC", "SELECT * FROM IncidenciasPC WHERE [idx]=0")
        FillDataSet("CambiosDH", "SELECT * FROM CambiosDH WHERE [idx]=0")
        FillDataSet("Hitos", "SELECT * FROM Hitos")
        FillDataSet("PlanTiempos", "SELECT * FROM PlanTiempos")
        FillDataSet("Adjuntos", "SELECT * FROM Adjuntos WHERE [idx]=0")

        ' Data moves out of the older layout are skipped for price bases, even when the matching
        ' columns or tables were just added.
        If Not Me.esBasePrecios Then
            'Traslado de observaciones
            If TABLA_OBS Then LeerObservacionesPMTv6()
            If TABLA_HITOS Then LeerHitosPMTv6()
            If TABLA_PLAN Then
                LeerPlanTiemposPMTv6()
                ' Reloaded so the DataSet holds the rows that LeerPlanTiemposPMTv6 just wrote, not
                ' the empty table loaded above.
                FillDataSet("PlanTiempos", "SELECT * FROM PlanTiempos")
            End If
            If TABLA_TIPO Then
                CorregirPorcentajes()
            End If
        End If

        ' Runs regardless of esBasePrecios. When observations were moved, TrasladarNotas has
        ' already run once inside LeerObservacionesPMTv6.
        If trasladar_notas Then
            TrasladarNotas()
        End If
        If adjuntos_nuevo Then
            ConvertirAdjuntos()
        End If
    End Sub
    ''' <summary>
    ''' Moves the OBSERVACIONES value out of each concept's adjuntos XML into its observaciones
    ''' column, then strips the tag from adjuntos. Concepts are handled one at a time, each written
    ''' through UpdateDataSet and then cleared from the DataSet so it does not grow with every
    ''' concept. Any exception stops the loop and is logged. Concepts handled before the failure
    ''' have already been passed to UpdateDataSet, and TrasladarNotas is then skipped.
    ''' </summary>
    Sub LeerObservacionesPMTv6()
        Try
            Dim dv_adjuntos As New DataView
            ' Loads only the idx of concepts whose adjuntos text contains the literal tag, into a
            ' private DataSet separate from the shared one.
            Dim consulta As String = "SELECT idx FROM Conceptos WHERE adjuntos LIKE '%<OBSERVACIONES>%'"
            Dim cmd As New OleDb.OleDbCommand(consulta, cnn)
            Dim da_adjuntos As New OleDbDataAdapter(cmd)
            Dim ds_adjuntos As New DataSet
            da_adjuntos.Fill(ds_adjuntos, "Conceptos")
            dv_adjuntos = New DataView(ds_adjuntos.Tables("Conceptos"))
            For i As Integer = 0 To dv_adjuntos.Count - 1
                Dim idx As Long = dv_adjuntos(i)("idx")
                ' Concept is given the idx from the private query; its data is then read and
                ' written through the clsConcepto object.
                Dim oConcepto As clsConcepto = Me.Concepto(idx)
                Dim xmlADJUNTOS As String = oConcepto.GetDataString("adjuntos")
                Dim xmlOBSERVACIONES As String = GetValueXML(xmlADJUNTOS, "OBSERVACIONES")

                ' An empty tag value leaves observaciones unchanged, but the tag is still removed
                ' from adjuntos below.
                If xmlOBSERVACIONES <> "" Then
                    oConcepto.SetDataString("observaciones", xmlOBSERVACIONES)
                End If

                DelTagXML(xmlADJUNTOS, "OBSERVACIONES")
                oConcepto.SetDataString("adjuntos", xmlADJUNTOS)
                ' Lets the UI process pending messages while a large budget is migrated.
                My.Application.DoEvents()
                Me.UpdateDataSet("Conceptos")
                ' Clearing after each update means the DataSet's Conceptos table holds only the
                ' concept being processed.
                Me.ClearDataSet("Conceptos")
            Next
            TrasladarNotas()
        Catch ex As Exception
            AddLog("clsPMTv8.LeerObservacionesPMTv6: " & ex.Message)
        End Try
    End Sub


End Class
