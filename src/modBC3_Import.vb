Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Data.OleDb

''' <summary>
''' Holds the BC3 import routines and the state they share across passes. The fields are
''' module-level, so values such as the origin tag, the character set and the rename table live for
''' the whole session and are read by every record processor that follows.
''' </summary>
Module modBC3_Import

    ''' <summary>
    ''' Path of the BC3 file being imported. Every scan opens the file again from this path,
    ''' AddLogBC3 appends ".inf" to it for the log, and the P, G and F processors resolve file names
    ''' against its folder, so ImportarBC3 must set it before any other routine runs.
    ''' </summary>
    Private ruta_bc3 As String
    ''' <summary>
    ''' Raw version field from the ~V record. AnioVersionBC3 extracts the year from it, and
    ''' ProcesarRegistroK reads the DSP and DEC subfields only when that year is 2007 or later.
    ''' </summary>
    Private version_bc3 As String
    ''' <summary>
    ''' Program field of ~V, replaced by LeerRegistroV with one of three short tags when it matches
    ''' a known producer. Price reading in ProcesarRegistroC, rounding of percentage lines in
    ''' ProcesarRegistroD_Partida and the handling of measurement line types in ProcesarRegistroM
    ''' all branch on these tags.
    ''' </summary>
    Private origen_bc3 As String
    ''' <summary>
    ''' Code of the root concept, taken from the ~C code that contains "##" with the marks removed.
    ''' ImportarBC3 resets it to Nothing, and ProcesarRegistroD reads Nothing as "no root seen yet"
    ''' and may then set it to "_RAIZ_". TotalDecimalesRegistroC can also set it while ~K is being
    ''' read.
    ''' </summary>
    Private codigo_raiz As String
    ''' <summary>
    ''' Summary text of the root concept. In append mode ProcesarRegistroD and
    ''' ProcesarRegistroD_Raiz paste the concept whose code equals this text, when one exists,
    ''' instead of the chapter itself.
    ''' </summary>
    Private texto_raiz As String
    ''' <summary>
    ''' Count of physical lines read by the current scan. Every scanning routine resets it to 0, so
    ''' it only reflects the most recent scan.
    ''' </summary>
    Private numero_linea As Integer
    ''' <summary>
    ''' Number of records handed to NuevoRegistro in the current pass, starting at 1 for the first.
    ''' The processors show it as the progress position and in the "n/total" status text.
    ''' </summary>
    Private numero_registro As Integer
    Private total_lineas As Integer
    ''' <summary>
    ''' Number of lines holding the marker of the pass about to run, counted by ImportarBC3 just
    ''' before each pass to size the progress bar. A line with two markers counts once and a marker
    ''' inside text counts too, so it can differ from the real record count.
    ''' </summary>
    Private total_registros As Integer
    ''' <summary>
    ''' Continuation line read by the scanners. It is declared at module level but is only used
    ''' inside each scan loop.
    ''' </summary>
    Private nueva_linea As String
    ''' <summary>
    ''' Character-set field of ~V. Only the value "850" has an effect: summaries, long texts,
    ''' parametric lines and measurement comments are then passed through ANSI_850. LeerRegistroV
    ''' turns an empty field into "850".
    ''' </summary>
    Private juego_caracteres As String = "ANSI"
    ''' <summary>
    ''' Indirect-cost percentage from the first coefficient subfield of ~K, rounded to 2 decimals
    ''' and stored as the "CI" setting. ImportarPresupuestoBC3 reads that setting back after the
    ''' import, applies it and then stores 0.
    ''' </summary>
    Private coeficienteCI As Decimal = 0
    Private id_conceptoPP() As Long
    Private posicionPP() As Integer
    Private numero_pp As Integer
    ''' <summary>
    ''' Root price rounded to decDC, set when the "##" concept is read by ProcesarRegistroC or
    ''' TotalDecimalesRegistroC.
    ''' </summary>
    Private importe_presupuesto As Decimal
    ''' <summary>
    ''' Parent codes whose ~D record has been processed, each wrapped as &lt;code&gt;. The
    ''' delimiters make the Contains test match whole codes, so "A1" does not match "&lt;A10&gt;". A
    ''' second ~D for the same parent is only logged as repeated.
    ''' </summary>
    Private descomposiciones_importadas As String
    ''' <summary>
    ''' Percentage codes, wrapped as &lt;code&gt;, whose rate on a decomposition line differed from
    ''' the concept's own price. ImportarBC3 empties it before the ~C pass and
    ''' ProcesarRegistroD_Partida fills it.
    ''' </summary>
    Private conceptos_porcentajes As String
    ''' <summary>
    ''' Batch counter for periodic dataset writes. LeerRegistros sets it to 1 and NuevoRegistro adds
    ''' 1 per record before dispatching, so ProcesarRegistroC sees 250 after the 249th record of a
    ''' pass, writes the pending rows and sets it back to 1.
    ''' </summary>
    Private registros_leidos As Integer
    Private id_conceptoCI As Long
    ''' <summary>
    ''' Section codes from the ~L header record, paired by index with titulos_secciones.
    ''' ProcesarRegistroL rebuilds both arrays from each header, sizing them to the number of
    ''' code/title pairs, and uses them to put titles before each section text.
    ''' </summary>
    Private codigos_secciones() As String
    Private titulos_secciones() As String

    ''' <summary>
    ''' Pair recorded when a ~C code clashes with an existing concept whose stored code differs only
    ''' in case: the code as read and the underscore-prefixed code actually stored.
    ''' </summary>
    Public Structure TRC
        Dim codigo_original As String
        Dim codigo_nuevo As String
    End Structure

    ''' <summary>
    ''' Rename table, Nothing until the first clash. ProcesarRegistroC appends to it, and the T, D,
    ''' M, G, F and L processors scan it linearly to translate codes; the loops do not stop at a
    ''' match, so a later entry for the same original wins. ImportarBC3 does not reset it, so
    ''' entries stay for later imports in the same session.
    ''' </summary>
    Private reemplazos() As TRC = Nothing

    ''' <summary>
    ''' Runs the import as a fixed series of passes: ~V, then ~K unless appending, then ~C, ~T, ~P,
    ''' ~D, ~M unless the target is a price base, ~G, ~F and ~L. The order matters because later
    ''' passes look concepts up by code, ~D may instantiate parametric concepts defined by ~P, and
    ''' ~M looks up decomposition rows created by ~D. Each pass counts its marker lines for the
    ''' progress bar, reads its records through LeerRegistros, and writes the pending dataset rows
    ''' before the next pass.
    ''' </summary>
    Public Sub ImportarBC3(ByVal ruta_archivo As String)

        ' 1. Ubicación del archivo a importar
        ruta_bc3 = ruta_archivo
        ' Start time, used only for the elapsed-milliseconds line printed at the end.
        Dim fecha_inicio As DateTime = Now
        ' Clearing the root code lets ProcesarRegistroD detect the root anew for this file;
        ' otherwise a root code from an earlier import would still match its parents.
        numero_pp = 0
        codigo_raiz = Nothing

        ' 2. Contar el número total de líneas
        frmMain.ProgressBar1.Visible = True
        ' The log is deleted first so it holds only messages from this import; both callers show a
        ' warning when it exists afterwards.
        EliminarArchivo(ruta_bc3 & ".inf")
        Dim fs_aux As New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        Dim sr_aux As New StreamReader(fs_aux)
        sr_aux.ReadLine()
        ' The first ReadLine sits outside the loop, so counting starts at 1; an empty file still
        ' yields 1.
        total_lineas = 1
        While Not sr_aux.EndOfStream
            sr_aux.ReadLine()
            total_lineas += 1
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 3. Leer la codificación del BC3 (desde el registro ~V)
        LeerRegistroV()

        ' 4. Leer los decimales y coeficientes (~K)
        If Not agregando_bc3 Then
            ' When appending into an open budget the ~K record is not read, so the budget keeps
            ' its own decimal settings and ProcesarRegistroK never drops and recreates its tables.
            LeerRegistros("K")
        End If

        ' 5. Contar los registros de conceptos (~C)
        fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        sr_aux = New StreamReader(fs_aux)
        total_registros = 0
        Dim cadena_aux As String
        While Not sr_aux.EndOfStream
            cadena_aux = sr_aux.ReadLine
            ' Counts lines, not records: a "~C" inside a text also counts. The value only sizes
            ' the progress bar.
            If cadena_aux.Contains("~C") Then
                total_registros += 1
            End If
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 6. Importar los registros de conceptos (~C)
        conceptos_porcentajes = ""
        frmMain.IniciarBarraProgreso(total_registros)
        LeerRegistros("C")
        frmMain.txtInfo.Text = "Guardando conceptos ..."
        My.Application.DoEvents()
        ' Writes the concept rows created by the pass and clears the in-memory set, so the ~T pass
        ' starts from the stored table with an empty cache.
        pmt.UpdateDataSet("Conceptos")
        pmt.ClearDataSet("Conceptos")

        ' 7. Contar los registros de textos (~T)
        fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        sr_aux = New StreamReader(fs_aux)
        total_registros = 0
        While Not sr_aux.EndOfStream
            cadena_aux = sr_aux.ReadLine
            If cadena_aux.Contains("~T") Then
                total_registros += 1
            End If
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 8. Importar el texto extendido de descripción (~T)
        frmMain.IniciarBarraProgreso(total_registros)
        ' ~T records must follow ~C because ProcesarRegistroT attaches each text to a concept that
        ' must already exist.
        LeerRegistros("T")
        frmMain.txtInfo.Text = "Guardando conceptos ..."
        My.Application.DoEvents()
        pmt.UpdateDataSet("Conceptos")
        pmt.ClearDataSet("Conceptos")

        ' 9. Contar los registros de precios paramétricos (~P)
        fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        sr_aux = New StreamReader(fs_aux)
        total_registros = 0
        While Not sr_aux.EndOfStream
            cadena_aux = sr_aux.ReadLine
            If cadena_aux.Contains("~P") Then
                total_registros += 1
            End If
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 10. Importar los precios paramétricos (~P)
        frmMain.IniciarBarraProgreso(total_registros)
        LeerRegistros("P")
        frmMain.txtInfo.Text = "Guardando precios paramétricos ..."
        My.Application.DoEvents()
        ' A ~P pass can create decomposition rows, change concept types and add parameter
        ' variables, so all three tables are written before memory is cleared.
        pmt.UpdateDataSet("Descomposiciones")
        pmt.UpdateDataSet("Conceptos")
        pmt.UpdateDataSet("Variables")
        ClearMemory()

        ' 11. Contar los registros de descomposición (~D)
        fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        sr_aux = New StreamReader(fs_aux)
        total_registros = 0
        While Not sr_aux.EndOfStream
            cadena_aux = sr_aux.ReadLine
            If cadena_aux.Contains("~D") Then
                total_registros += 1
            End If
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 12. Importar las descomposiciones (~D)
        descomposiciones_importadas = ""
        frmMain.IniciarBarraProgreso(total_registros)
        LeerRegistros("D")
        frmMain.txtInfo.Text = "Guardando descomposiciones ..."
        ' When no parametric description file was recorded, a generic "%" concept that is not a
        ' chapter is removed after the ~D pass; by then ProcesarRegistroD_Partida has used it as
        ' the template for the numbered %N concepts it creates.
        If pmt.GetOtrosDatos("descripParamDLL", "") = "" Then
            If pmt.ExisteConcepto("%") Then
                If Not pmt.Concepto("%").esCapitulo Then
                    pmt.Concepto("%").Eliminar()
                End If
            End If
        End If
        My.Application.DoEvents()
        pmt.UpdateDataSet("Conceptos")
        pmt.UpdateDataSet("Descomposiciones")

        ' 13. Importar las mediciones (~M)
        If Not pmt.esBasePrecios Then
            ' 13.1 Contar el número total de registros
            fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
            sr_aux = New StreamReader(fs_aux)
            total_registros = 0
            While Not sr_aux.EndOfStream
                cadena_aux = sr_aux.ReadLine
                If cadena_aux.Contains("~M") Then
                    total_registros += 1
                End If
            End While
            sr_aux.Close()
            fs_aux.Close()

            ' 13.2 Actualizar la tabla de Mediciones
            frmMain.IniciarBarraProgreso(total_registros)
            ' This pass runs only for budgets, since the enclosing test skips it for price bases;
            ' ProcesarRegistroM needs the Descomposiciones rows stored by the ~D pass just above.
            LeerRegistros("M")
            frmMain.txtInfo.Text = "Guardando mediciones ..."
            My.Application.DoEvents()
            pmt.UpdateDataSet("Descomposiciones")
            pmt.UpdateDataSet("LineasMedicion")
        End If

        ' 14. Contar el número total de registros de documentos gráficos ~G
        fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        sr_aux = New StreamReader(fs_aux)
        total_registros = 0
        While Not sr_aux.EndOfStream
            cadena_aux = sr_aux.ReadLine
            If cadena_aux.Contains("~G") Then
                total_registros += 1
            End If
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 15. Importar los documentos gráficos para sus conceptos
        frmMain.IniciarBarraProgreso(total_registros)
        ' ~G and ~F only attach existing files to existing concepts, so they run after the
        ' hierarchy has been stored.
        LeerRegistros("G")

        ' 16. Contar el número total de registros de documentos adjuntos ~F
        fs_aux = New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        sr_aux = New StreamReader(fs_aux)
        total_registros = 0
        While Not sr_aux.EndOfStream
            cadena_aux = sr_aux.ReadLine
            If cadena_aux.Contains("~F") Then
                total_registros += 1
            End If
        End While
        sr_aux.Close()
        fs_aux.Close()

        ' 17. Importar los archivos adjuntos para sus conceptos
        frmMain.IniciarBarraProgreso(total_registros)
        LeerRegistros("F")

        ' 18. Importar los pliegos (~L)
        frmMain.txtInfo.Text = "Guardando archivos adjuntos ..."
        My.Application.DoEvents()
        ' The progress maximum here is still the ~F line count from the step above.
        ' LeerRegistros("L") matches "~L" records only.
        frmMain.IniciarBarraProgreso(total_registros)
        LeerRegistros("L")
        frmMain.txtInfo.Text = "Guardando pliegos ..."

        ' Final write of the concept rows left by the last passes; SetProfundidad is called once
        ' the whole hierarchy exists.
        pmt.UpdateDataSet("Conceptos")
        pmt.SetProfundidad()

        Dim fecha_fin As DateTime = Now
        frmMain.DesactivarBarraProgreso()
        Debug.Print("Tiempo de importación BC3: " & Int((fecha_fin.Subtract(fecha_inicio)).TotalMilliseconds) & " ms")
    End Sub

    ''' <summary>
    ''' Reads the first line containing "~V" in Windows-1252 and pulls out the version, program,
    ''' character set and information type. Each GetRestoCampos call steps past one field, so the
    ''' version follows the first field and the character set is read after skipping the program and
    ''' the field after it. A type subfield of "1" switches the target into price-base mode; "3"
    ''' selects the certification listing and reads the next field as the certification number.
    ''' </summary>
    Public Sub LeerRegistroV()

        Dim cadena_aux As String
        Dim fs As New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs, Encoding.GetEncoding(1252))

        cadena_aux = sr.ReadLine
        ' Stops at the first ~V line; if there is none, the Contains test below skips parsing and
        ' the module fields keep whatever values they already had.
        While Not cadena_aux.Contains("~V") And Not sr.EndOfStream
            cadena_aux = sr.ReadLine
        End While

        If cadena_aux.Contains("~V") Then
            ' Everything after the first "|" is kept and apostrophes become dots, as NuevoRegistro
            ' does for other records, so the same field helpers parse it.
            Dim cadena_nueva As String = cadena_aux.Substring(cadena_aux.IndexOf("|") + 1).Replace("'", ".")

            cadena_nueva = GetRestoCampos(cadena_nueva)
            version_bc3 = GetCampo(cadena_nueva)
            cadena_nueva = GetRestoCampos(cadena_nueva)
            origen_bc3 = GetCampo(cadena_nueva)

            ' The first two checks collapse several release strings into two tags and the third
            ' matches case-insensitively; any other program text is kept as written and matches
            ' none of the tag comparisons made later.
            If origen_bc3.Contains("NORNEDOR 1.0") Or origen_bc3.Contains("NORNEDOR v1.0") Or origen_bc3.Contains("NORNEDOR 2004") Then
                origen_bc3 = "PMT<v5"
            ElseIf origen_bc3.Contains("NORNEDOR 2005") Or origen_bc3.Contains("NORNEDOR 2006") Or origen_bc3.Contains("NORNEDOR 2007") Or origen_bc3.Contains("NORNEDOR 2008") Or origen_bc3.Contains("NORNEDOR 2009") Then
                origen_bc3 = "PMT<v7"
            ElseIf origen_bc3.ToUpper.Contains("PRESTO") Then
                origen_bc3 = "Presto"
            End If

            cadena_nueva = GetRestoCampos(cadena_nueva)
            cadena_nueva = GetRestoCampos(cadena_nueva)
            juego_caracteres = GetCampo(cadena_nueva)
            ' An empty character-set field is treated as "850", which turns on ANSI_850 conversion
            ' for every text read afterwards.
            If juego_caracteres = "" Then juego_caracteres = "850"
            cadena_nueva = GetRestoCampos(cadena_nueva)
            cadena_nueva = GetRestoCampos(cadena_nueva)

            ' The information-type field is optional; when nothing remains after the comment
            ' field, the target mode is left as it was.
            If cadena_nueva <> "" Then
                Dim caracter As String = GetCampo(cadena_nueva)
                If caracter = "1" Then        ' Base de precios = Tipo(1)
                    pmt.SetBasePrecios(True)
                ElseIf caracter = "3" Then    ' Certificacion = Tipo(3)
                    tipo_listado = "CERT"

                    cadena_nueva = GetRestoCampos(cadena_nueva)
                    If cadena_nueva <> "" Then
                        ' The certification number comes from the field after the type; a
                        ' conversion exception leaves 0, and either value is stored as the
                        ' "numCert" setting.
                        Try
                            num_cert = GetCampo(cadena_nueva)
                        Catch ex As Exception
                            num_cert = 0
                        End Try
                        pmt.SetOtrosDatos("numCert", num_cert)
                    End If
                End If
            End If
        End If

        sr.Close()
        fs.Close()
    End Sub

    ''' <summary>
    ''' Walks the file once and hands every record of one type to NuevoRegistro. It finds the first
    ''' line containing "~" plus the type letter, drops the tilde, and then appends lines until the
    ''' buffer holds another "~": lines starting with "~" are appended as they are, other lines
    ''' after a CRLF, so multi-line text fields keep their breaks. The text up to the first "~" is
    ''' one record. The Finally block closes the file on every exit, while exceptions from the
    ''' processors still reach the caller.
    ''' </summary>
    Public Sub LeerRegistros(ByVal tipo As String)

        Dim cadena, cadena_aux, cadena_nueva As String
        Dim fs As New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs, Encoding.GetEncoding(1252))
        ' Resetting the counters gives each pass its own record numbering and starts the
        ' 250-record batch count at 1.
        numero_linea = 0
        numero_registro = 0
        registros_leidos = 1

        Try
        cadena = "~" & tipo
        cadena_aux = sr.ReadLine
        numero_linea += 1

        While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
            cadena_aux = sr.ReadLine
            numero_linea += 1
        End While

        If cadena_aux.Contains(cadena) Then
            ' Keeping the text from the type letter on means the record passed along starts with
            ' "X|", which NuevoRegistro strips through the first "|".
            cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)

            Do
                ' A NUL character ends the buffer; anything after it is discarded.
                If cadena_aux.Contains(ChrW(0)) Then
                    cadena_aux = cadena_aux.Substring(0, cadena_aux.IndexOf(ChrW(0)))
                End If
                ' Uses Contains, so a "~" anywhere in a continuation line ends the accumulation,
                ' not only one at the start of a line.
                While Not cadena_aux.Contains("~") And Not sr.EndOfStream
                    nueva_linea = sr.ReadLine
                    numero_linea += 1

                    If nueva_linea.TrimStart.StartsWith("~") Then
                        cadena_aux &= nueva_linea
                    Else
                        cadena_aux &= vbCrLf & nueva_linea
                    End If
                End While

                ' Another record of the same type is in the buffer: the text before the first "~"
                ' is emitted and scanning resumes after the next marker of this type. Example:
                ' with "C|A|1|~D|x~C|B|2|" the record "C|A|1|" is emitted and the buffer becomes
                ' "C|B|2|", passing over the ~D text between them.
                If cadena_aux.Contains(cadena) Then
                    cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                    NuevoRegistro(tipo, cadena_nueva)
                    cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)
                Else
                    ' The buffer ends in a record of another type: the current record is emitted,
                    ' then lines are read forward to the next one holding this type's marker; at
                    ' end of file the buffer is emptied, which ends the loop.
                    If cadena_aux.Contains("~") Then
                        cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                        NuevoRegistro(tipo, cadena_nueva)
                        If Not sr.EndOfStream Then
                            cadena_aux = sr.ReadLine
                            numero_linea += 1

                            While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
                                cadena_aux = sr.ReadLine
                                numero_linea += 1
                            End While

                            If cadena_aux.Contains(cadena) Then cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1) Else cadena_aux = ""
                        Else
                            cadena_aux = ""
                        End If
                    Else
                        ' No further "~" before end of file, so the whole buffer is the last
                        ' record.
                        cadena_nueva = cadena_aux
                        NuevoRegistro(tipo, cadena_nueva)
                        cadena_aux = ""
                    End If
                End If
                ' DoEvents keeps the window responsive during long passes and also lets user input
                ' run between records.
                My.Application.DoEvents()
            Loop Until cadena_aux = ""
        End If

        Finally
            sr.Close()
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Strips the type letter and its separator, replaces every apostrophe with a dot so decimal
    ''' values written with either separator parse alike, counts the record and routes it by type.
    ''' Types Y, W, E, O, X, N, A and B are accepted and ignored; L, Q and J share
    ''' ProcesarRegistroL, though ImportarBC3 only runs an "L" pass. The replacement covers the
    ''' whole record, so apostrophes inside texts also become dots.
    ''' </summary>
    Public Sub NuevoRegistro(ByVal tipo As String, ByVal registro As String)

        Dim cadena As String = Replace(registro.Substring(registro.IndexOf("|") + 1), "'", ".")   ' Asegurarse que el separador de decimales es el punto (.)

        numero_registro += 1
        registros_leidos += 1
        Select Case tipo
            Case "K"
                ProcesarRegistroK(cadena)
            Case "C"
                ProcesarRegistroC(cadena)
            Case "D"
                ProcesarRegistroD(cadena)
            Case "Y"
            Case "T"
                ProcesarRegistroT(cadena)
            Case "P"
                ProcesarRegistroP(cadena)
            Case "L", "Q", "J"
                ProcesarRegistroL(cadena)
            Case "W"
            Case "G"
                ProcesarRegistroG(cadena)
            Case "E", "O", "X"
            Case "M"
                ProcesarRegistroM(cadena)
            Case "N"
            Case "A", "B"
            Case "F"
                ProcesarRegistroF(cadena)
        End Select
    End Sub

    ''' <summary>
    ''' Reads the ~K record: the second field holds the coefficients, and the decimal counts come
    ''' from the third field when it is non-empty, otherwise from the first. Each decimal subfield
    ''' follows one rule: empty gives a default (2, or 3 for yield and factor counts), otherwise its
    ''' absolute value capped at 28, the largest scale a Decimal holds, and a signed value below -4
    ''' is replaced by the largest count MaximoDecimales finds in the file. Counts go both into the
    ''' global dec* variables used for rounding and into the stored settings.
    ''' </summary>
    Public Sub ProcesarRegistroK(ByRef campos As String)

        Dim cadena_campo, cadena_subcampo, cadena_campo_DN, cadena_campo_D As String
        Dim decimales As Integer
        ' Set when any decimal count exceeds 4. At the end it drops the four main tables and
        ' recreates them with TEXT columns for prices, quantities, amounts and factors; that is
        ' only possible because ~K is read before any ~C, ~D or ~M rows are written, and
        ' ImportarBC3 skips ~K when appending, so an existing budget's tables are never dropped.
        Dim requiere_8dec As Boolean = False

        ' First field, holding the decimals in the first layout; it is kept until the third field
        ' is known to be empty.
        cadena_campo = GetCampo(campos)
        campos = GetRestoCampos(campos)
        cadena_campo_DN = GetCampo(campos)

        ' 1. Obtener los coeficientes (CI, GG, BI, BAJA, IVA)
        cadena_subcampo = GetSubcampo(cadena_campo_DN)
        ' The coefficient subfields come in the order CI, GG, BI, BAJA, IVA; an empty one leaves
        ' its stored setting untouched.
        If cadena_subcampo <> "" Then
            ' Example: "12.5" becomes 12.50; it is stored as text in the "CI" setting and applied
            ' after the import by ImportarPresupuestoBC3.
            coeficienteCI = RoundDec(TDec(cadena_subcampo), 2)
            pmt.SetOtrosDatos("CI", coeficienteCI.ToString)
        End If

        cadena_campo_DN = GetRestoSubcampos(cadena_campo_DN)
        cadena_subcampo = GetSubcampo(cadena_campo_DN)
        If cadena_subcampo <> "" Then
            pmt.SetOtrosDatos("GG", cadena_subcampo)
        End If

        cadena_campo_DN = GetRestoSubcampos(cadena_campo_DN)
        cadena_subcampo = GetSubcampo(cadena_campo_DN)
        If cadena_subcampo <> "" Then
            pmt.SetOtrosDatos("BI", cadena_subcampo)
        End If

        cadena_campo_DN = GetRestoSubcampos(cadena_campo_DN)
        cadena_subcampo = GetSubcampo(cadena_campo_DN)
        If cadena_subcampo <> "" Then
            Dim baja As Decimal = -TDec(cadena_subcampo)
            pmt.SetOtrosDatos("BAJA", GetSubcampo(cadena_campo_DN))
        End If

        cadena_campo_DN = GetRestoSubcampos(cadena_campo_DN)
        cadena_subcampo = GetSubcampo(cadena_campo_DN)
        If cadena_subcampo <> "" Then
            pmt.SetOtrosDatos("IVA", cadena_subcampo)
        End If

        ' 2. Obtener el número de decimales
        campos = GetRestoCampos(campos)
        cadena_campo_D = GetCampo(campos)
        ' An empty third field means the first layout, where the decimal subfields are read from
        ' the first field in the order DN, DD, DS, DR, DI, DUO (also used for DES and DEC) and DC.
        If cadena_campo_D = "" Then         ' Los decimales están en el primer campo
            cadena_subcampo = GetSubcampo(cadena_campo)
            If cadena_subcampo = "" Then                                            ' DN
                decimales = 2
            Else
                ' Example: "-6" gives 6 here and is then replaced by MaximoDecimales("DN") because
                ' -6 is below -4; "-3" simply gives 3; "35" is capped at 28.
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DN
                    decimales = MaximoDecimales("DN")
                End If
            End If
            ' Counts above 4 set the flag that rebuilds the tables at the end of this routine.
            If decimales > 4 Then requiere_8dec = True
            decDN = decimales : pmt.SetOtrosDatos("DN", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
            cadena_subcampo = GetSubcampo(cadena_campo)
            If cadena_subcampo = "" Then                                            ' DD
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DD
                    decimales = MaximoDecimales("DD")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDD = decimales : pmt.SetOtrosDatos("DD", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
            cadena_subcampo = GetSubcampo(cadena_campo)
            If cadena_subcampo = "" Then                                            ' DS
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DS
                    decimales = MaximoDecimales("DS")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            ' In the first layout DS also supplies DSP, DR supplies both DRS and DFS, and the
            ' following subfield supplies DUO, DES and DEC together.
            decDS = decimales : decDSP = decimales
            pmt.SetOtrosDatos("DS", decimales.ToString)
            pmt.SetOtrosDatos("DSP", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
            cadena_subcampo = GetSubcampo(cadena_campo)
            If cadena_subcampo = "" Then                                            ' DR
                decimales = 3
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DR
                    decimales = MaximoDecimales("DR")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDRS = decimales : decDFS = decimales
            pmt.SetOtrosDatos("DRS", decimales.ToString)
            pmt.SetOtrosDatos("DFS", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
            cadena_subcampo = GetSubcampo(cadena_campo)
            ' This DI subfield and the next one do not call MaximoDecimales, so a value below -4
            ' just keeps its absolute value, capped at 28.
            If cadena_subcampo = "" Then                                            ' DI
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDI = decimales : pmt.SetOtrosDatos("DI", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
            cadena_subcampo = GetSubcampo(cadena_campo)
            If cadena_subcampo = "" Then                                            ' DUO, DES, DEC
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDUO = decimales : decDES = decimales : decDEC = decimales
            pmt.SetOtrosDatos("DUO", decimales.ToString)
            pmt.SetOtrosDatos("DES", decimales.ToString)
            pmt.SetOtrosDatos("DEC", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
            cadena_subcampo = GetSubcampo(cadena_campo)
            If cadena_subcampo = "" Then                                            ' DC
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DC
                    decimales = MaximoDecimales("DC")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDC = decimales : pmt.SetOtrosDatos("DC", decimales.ToString)

            cadena_campo = GetRestoSubcampos(cadena_campo)
        Else
            ' Second layout: the third field lists DRC, DC, one subfield left unread, DFS, DRS,
            ' another unread one, DUO, DI, DES, DN, DD, DS and, for versions from 2007 on, DSP and
            ' DEC. Each double GetRestoSubcampos call below steps over one of the unread
            ' subfields.
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DRC
                decimales = 3
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DRC
                    decimales = MaximoDecimales("DRC")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            ' DRC is only stored as a setting; no dec* variable is assigned for it.
            pmt.SetOtrosDatos("DRC", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DC
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDC = decimales : pmt.SetOtrosDatos("DC", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DFS
                decimales = 3
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DFS
                    decimales = MaximoDecimales("DFS")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDFS = decimales : pmt.SetOtrosDatos("DFS", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DRS
                decimales = 3
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DRS
                    decimales = MaximoDecimales("DRS")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDRS = decimales : pmt.SetOtrosDatos("DRS", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DUO
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DUO
                    decimales = MaximoDecimales("DUO")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDUO = decimales : pmt.SetOtrosDatos("DUO", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DI
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DI
                    decimales = MaximoDecimales("DI")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDI = decimales : pmt.SetOtrosDatos("DI", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DES
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DES
                    decimales = MaximoDecimales("DES")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDES = decimales : pmt.SetOtrosDatos("DES", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DN
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DN
                    decimales = MaximoDecimales("DN")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDN = decimales : pmt.SetOtrosDatos("DN", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DD
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DD
                    decimales = MaximoDecimales("DD")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDD = decimales : pmt.SetOtrosDatos("DD", decimales.ToString)

            cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            cadena_subcampo = GetSubcampo(cadena_campo_D)
            If cadena_subcampo = "" Then                                            ' DS
                decimales = 2
            Else
                decimales = Math.Abs(CInt(cadena_subcampo))
                If decimales > 28 Then
                    decimales = 28
                End If
                If CInt(cadena_subcampo) < -4 Then                                 ' DS
                    decimales = MaximoDecimales("DS")
                End If
            End If
            If decimales > 4 Then requiere_8dec = True
            decDS = decimales : pmt.SetOtrosDatos("DS", decimales.ToString)

            ' NO SE PROCESA SI ES ANTERIOR A FIEBDC-3/2007
            If AnioVersionBC3(version_bc3) >= 2007 Then
                cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
                cadena_subcampo = GetSubcampo(cadena_campo_D)
                If cadena_subcampo = "" Then                                        ' DSP
                    decimales = 2
                Else
                    decimales = Math.Abs(CInt(cadena_subcampo))
                    If decimales > 28 Then
                        decimales = 28
                    End If
                    If CInt(cadena_subcampo) < -4 Then                              ' DSP
                        ' A DSP below -4 falls back to the DS count already read instead of
                        ' scanning the file.
                        decimales = decDS
                    End If
                End If
                If decimales > 4 Then requiere_8dec = True
                decDSP = decimales : pmt.SetOtrosDatos("DSP", decimales.ToString)

                cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
                cadena_subcampo = GetSubcampo(cadena_campo_D)
                If cadena_subcampo = "" Then                                        ' DEC
                    decimales = 2
                Else
                    decimales = Math.Abs(CInt(cadena_subcampo))
                    If decimales > 28 Then
                        decimales = 28
                    End If
                End If
                If decimales > 4 Then requiere_8dec = True
                decDEC = decimales : pmt.SetOtrosDatos("DEC", decimales.ToString)

                cadena_campo_D = GetRestoSubcampos(cadena_campo_D)
            Else
                ' VERSIONES ANTERIORES A FIEBDC-3/2007
                decDSP = decDS
                ' Older versions, and any version whose year AnioVersionBC3 cannot read and
                ' reports as 0, carry no DSP or DEC subfields here, so DSP copies DS and DEC
                ' copies DUO.
                pmt.SetOtrosDatos("DSP", decDSP.ToString)
                decDEC = decDUO
                pmt.SetOtrosDatos("DEC", decDEC.ToString)
            End If
        End If

        ' 3. Crear de nuevo las tablas si se necesitan 8 decimales
        If requiere_8dec Then

            ' Borrar todas las tablas
            pmt.Ejecutar("DROP TABLE Conceptos")
            pmt.Ejecutar("DROP TABLE Descomposiciones")
            pmt.Ejecutar("DROP TABLE LineasMedicion")
            pmt.Ejecutar("DROP TABLE LineasCertificacion")

            ' Crear de nuevo las tablas
            pmt.Ejecutar("CREATE TABLE Conceptos " _
                       & "([idx] LONG PRIMARY KEY, " _
                       & "[codigo] TEXT(30) UNIQUE, " _
                       & "[ud] TEXT(30), " _
                       & "[textocorto] TEXT(150), " _
                       & "[textolargo] LONGTEXT, " _
                       & "[precio] TEXT(255), " _
                       & "[esCap] LOGICAL, " _
                       & "[conSC] LOGICAL, " _
                       & "[tipo] TEXT(5), " _
                       & "[esNuevo] LOGICAL, " _
                       & "[adjuntos] LONGTEXT, " _
                       & "[prof] INTEGER, " _
                       & "[fecha] DATETIME, " _
                       & "[uso] INTEGER, " _
                       & "[formato] LONGTEXT, " _
                       & "[info] LONGTEXT, " _
                       & "[asociado] LONG, " _
                       & "[resumen] LONGTEXT, " _
                       & "[observaciones] LONGTEXT, " _
                       & "[referencia] TEXT(45), " _
                       & "[acta_pc] INTEGER, " _
                       & "[fecha_dp] DATETIME, " _
                       & "[norma] TEXT(255), " _
                       & "[tags] TEXT(255), " _
                       & "[visitas] LONG)")

            pmt.Ejecutar("CREATE TABLE Descomposiciones " _
                       & "([idx] LONG PRIMARY KEY, " _
                       & "[padre] LONG, " _
                       & "[hijo] LONG, " _
                       & "[posicion] INTEGER, " _
                       & "[cant_tipo] TEXT(255), " _
                       & "[cant_real] TEXT(255), " _
                       & "[cant_cert] TEXT(255), " _
                       & "[imp_tipo] TEXT(255), " _
                       & "[imp_real] TEXT(255), " _
                       & "[imp_cert] TEXT(255), " _
                       & "[factor] TEXT(255), " _
                       & "[modificado] INTEGER, " _
                       & "[porcentaje] TEXT(50), " _
                       & "[desv_tipo] TEXT(50), " _
                       & "[adjuntos] LONGTEXT, " _
                       & "[fecha] DATETIME, " _
                       & "[condiciones] TEXT(255), " _
                       & "[formula] TEXT(255), " _
                       & "[notas] LONGTEXT, " _
                       & "[cc1] TEXT(255), " _
                       & "[cc2] TEXT(255), " _
                       & "[cc3] TEXT(255), " _
                       & "[cc4] TEXT(255), " _
                       & "[cg1] INTEGER, " _
                       & "[cg2] INTEGER, " _
                       & "[cg3] INTEGER, " _
                       & "[cg4] INTEGER, " _
                       & "[texto1] TEXT(255), " _
                       & "[texto2] TEXT(255))")

            pmt.Ejecutar("CREATE TABLE LineasMedicion " _
                       & "([idx] LONG PRIMARY KEY, " _
                       & "[partida] LONG, " _
                       & "[posicion] INTEGER, " _
                       & "[descripcion] TEXT(150), " _
                       & "[ud] TEXT(255), " _
                       & "[longitud] TEXT(255), " _
                       & "[anchura] TEXT(255), " _
                       & "[altura] TEXT(255), " _
                       & "[parcial] TEXT(255), " _
                       & "[tipo] INTEGER, " _
                       & "[modificado] INTEGER, " _
                       & "[adjuntos] LONGTEXT)")

            pmt.Ejecutar("CREATE TABLE LineasCertificacion " _
                       & "([idx] LONG PRIMARY KEY, " _
                       & "[partida] LONG, " _
                       & "[posicion] INTEGER, " _
                       & "[descripcion] TEXT(150), " _
                       & "[ud] TEXT(255), " _
                       & "[longitud] TEXT(255), " _
                       & "[anchura] TEXT(255), " _
                       & "[altura] TEXT(255), " _
                       & "[parcial] TEXT(255), " _
                       & "[tipo] INTEGER, " _
                       & "[modificado] INTEGER, " _
                       & "[adjuntos] LONGTEXT)")
        End If
    End Sub

    ''' <summary>
    ''' Creates one concept from a ~C record. The code field marks the root with "##" and chapters
    ''' with "#"; the root only updates codigo_raiz, texto_raiz and importe_presupuesto and creates
    ''' no row. Other codes are checked for emptiness, length and case clashes, and stored with
    ''' unit, summary, a rounded price, type and use count. The rounding count depends on the kind
    ''' of code and on whether the file holds a decomposition for it, which
    ''' ConceptoTieneDescomposicion and EsUnidadObra find by rescanning the whole file.
    ''' </summary>
    Public Sub ProcesarRegistroC(ByRef campos As String)

        ' En este proceso se crea el precio

        Dim cadena_aux As String = "~C|" & campos
        Dim cadena_campo As String
        Dim subcampo_coef As String
        Dim campo_precio As String
        Dim campo_resumen As String
        Dim campo_ud As String
        Dim codigo_precio As String
        Dim precio As Decimal
        Dim coef As String
        Dim campo_tipo As String
        Dim es_capitulo As Boolean
        Dim id_concepto As Long
        Dim concepto As clsConcepto

        ' 1. Obtener los datos
        ' 1.1. Código.
        cadena_campo = GetCampo(campos)
        ' 1.2. Unidad de medida.
        campos = GetRestoCampos(campos)
        campo_ud = GetCampo(campos)
        ' 1.3. Resumen.
        campos = GetRestoCampos(campos)
        campo_resumen = GetCampo(campos).Replace("'", ".")
        ' Conversion to the 850 character set is applied only when the ~V record asked for it.
        If juego_caracteres = "850" Then campo_resumen = ANSI_850(campo_resumen)

        ' 1.4. Precio sin costes indirectos.
        campos = GetRestoCampos(campos)
        campo_precio = GetCampo(campos)

        ' Only the first subfield of the price field is read. When it is not numeric, files with
        ' the third origin tag are read one field further on, and for all others the price becomes
        ' 0. The dot is swapped for the local decimal symbol before TDec converts it.
        If campo_precio = "" Then
            precio = 0
        Else
            subcampo_coef = GetSubcampo(campo_precio)
            If Not IsNumeric(subcampo_coef) Then
                If origen_bc3 = "Presto" Then                               ' En el caso de Presto el precio es vacío
                    campos = GetRestoCampos(campos)
                    campo_precio = GetCampo(campos)                        ' El precio está más adelante
                    subcampo_coef = GetSubcampo(campo_precio)
                    If Not IsNumeric(subcampo_coef) Then
                        precio = 0
                    Else
                        precio = TDec(subcampo_coef.Replace(".", simbolo_decimal))  ' Se considera separador de decimales el punto y no la coma
                    End If
                Else
                    precio = 0
                End If
            Else
                precio = TDec(subcampo_coef.Replace(".", simbolo_decimal))  ' Se considera separador de decimales el punto y no la coma
            End If
        End If
        ' 1.5. Coeficiente de mediciones auxiliares (no se usa).
        campos = GetRestoCampos(campos)
        coef = GetSubcampo(GetCampo(campos))
        ' 1.6. Tipo de recurso.
        campos = GetRestoCampos(campos)
        campo_tipo = GetCampo(campos)

        ' 2. Corregir el código del precio
        codigo_precio = GetSubcampo(cadena_campo).TrimEnd.Replace(" ", "_")

        ' When appending, a code that already exists in the open budget is left untouched, price
        ' included.
        If agregando_bc3 And pmt.ExisteConcepto(codigo_precio) Then Exit Sub   ' Si ya existe en el grid no hay que recalcular los importes

        ' 3. Existe el precio ?
        If codigo_precio.Contains("##") Then
            ' "##" marks the root: its code and summary are kept, its price is rounded to decDC,
            ' and no concept row is created.
            codigo_raiz = codigo_precio.Replace("#", "")
            texto_raiz = campo_resumen
            importe_presupuesto = RoundDec(precio, decDC)
        Else
            ' A single "#" marks a chapter; the marks are then removed from the stored code.
            es_capitulo = codigo_precio.Contains("#")
            codigo_precio = codigo_precio.Replace("#", "")

            frmMain.AsignarPorcentajeProgreso(numero_registro)
            frmMain.txtInfo.Text = "Importando BC3: Conceptos (" & numero_registro & "/" & total_registros & ")"

            ' The code was cleaned to its first subfield with trailing blanks dropped, inner
            ' spaces turned into underscores and marks removed, which is the same cleaning the
            ' other processors apply so lookups match; an empty result is logged and skipped.
            If codigo_precio = "" Then
                AddLogBC3("Error en registro C (registro sin código):" & cadena_aux)
                Exit Sub
            End If

            ' Codes are capped at 20 characters; ProcesarRegistroT applies the same cut so texts
            ' still find these concepts.
            If codigo_precio.Length > 20 Then
                codigo_precio = codigo_precio.Substring(0, 20)
                AddLogBC3("Aviso en registro C (código truncado):" & cadena_aux)
            End If

            ' ExisteConcepto can match a code that differs only in case. An exact match is a
            ' duplicate and the record is dropped; otherwise underscores are prefixed until no
            ' concept matches, and the pair goes into reemplazos so later records using the
            ' original code reach the renamed concept. Example: existing "ab1" and a new "AB1"
            ' give "_AB1", or "__AB1" if that is taken too.
            If pmt.ExisteConcepto(codigo_precio) Then
                If pmt.Concepto(codigo_precio).GetDataCodigo = codigo_precio Then
                    AddLogBC3("Error en registro C (concepto duplicado): " & cadena_aux)
                    Exit Sub
                Else
                    ' Existe otro concepto de nombre igual pero con distinto nivel de mayúsculas y minúsculas
                    If reemplazos Is Nothing Then
                        ReDim Preserve reemplazos(0)
                    Else
                        ReDim Preserve reemplazos(UBound(reemplazos) + 1)
                    End If
                    reemplazos(UBound(reemplazos)).codigo_original = codigo_precio
                    Do While pmt.ExisteConcepto(codigo_precio) : codigo_precio = "_" & codigo_precio : Loop
                    reemplazos(UBound(reemplazos)).codigo_nuevo = codigo_precio
                End If
            End If

            id_concepto = pmt.CrearNuevoConcepto
            concepto = pmt.Concepto(id_concepto)
            With concepto
                .SetDataString("codigo", codigo_precio)
                ' The unit is cut to 3 characters and the summary to 100.
                .SetDataString("ud", Left(campo_ud, 3))
                .SetDataString("textocorto", Left(campo_resumen, 100))

                ' Redondeo del precio
                If precio > 0 Then
                    ' Rounding applies only to positive prices. Codes containing % or & are
                    ' divided by 100, so "3" becomes 0.03 at decDI. Chapters use decDC; if DUO,
                    ' DES, DEC and DI agree that count is used; concepts with their own
                    ' decomposition use decDI, or decDEC when decDI differs from decDES and no
                    ' chapter lists the concept as a child; all others use decDES.
                    If codigo_precio.Contains("%") Or codigo_precio.Contains("&") Then
                        precio = RoundDec(precio / 100, decDI)
                    ElseIf es_capitulo Then
                        precio = RoundDec(precio, decDC)
                    ElseIf decDUO = decDES And decDUO = decDEC And decDUO = decDI Then
                        precio = RoundDec(precio, decDUO)
                    ElseIf ConceptoTieneDescomposicion(codigo_precio) Then
                        If decDI <> decDES Then
                            If EsUnidadObra(codigo_precio) Then precio = RoundDec(precio, decDI) Else precio = RoundDec(precio, decDEC)
                        Else
                            precio = RoundDec(precio, decDI)
                        End If
                    Else
                        precio = RoundDec(precio, decDES)
                    End If
                End If

                ' Asignación de datos
                .SetDataDecimal("precio", precio)
                .SetDataBoolean("esCap", es_capitulo)
                .SetDataBoolean("conSC", False)
                .SetDataString("tipo", campo_tipo)
                .SetDataInteger("uso", 0)
                ' New chapters are flagged as new only in budgets, not in price bases.
                If es_capitulo And Not pmt.esBasePrecios Then .SetDataBoolean("esNuevo", True)

            End With

            ' The test is an equality, so the batch write happens only when this path sees the
            ' counter at exactly 250; ImportarBC3 writes whatever remains after the pass.
            If registros_leidos = 250 Then
                pmt.UpdateDataSet("Conceptos")
                pmt.ClearDataSet("Conceptos")
                registros_leidos = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles ~P records. A record with an empty first field is the header: it names the
    ''' parametric description file, whose path is stored as the "descripParamDLL" setting, copied
    ''' into the application's Bases folder for price bases when missing there, and loaded through
    ''' OpenDLL. When codificacion_dll is "1", the other records only move the progress bar.
    ''' Otherwise each record's body is parsed line by line into variables and decomposition rows of
    ''' an existing parent concept, and the three tables are written and cleared after each record.
    ''' </summary>
    Public Sub ProcesarRegistroP(ByRef campos As String)

        ' Se utiliza para importar los conceptos paramétricos.
        Dim cadena_aux As String

        cadena_aux = GetCampo(campos)
        If cadena_aux = "" Then                             ' Registro de cabecera: archivo de descripción paramétrica
            campos = GetRestoCampos(campos)
            ' Two fields are skipped, so the file name is the third field of the header.
            campos = GetRestoCampos(campos)
            cadena_aux = GetCampo(campos)
            ' The stored setting is built by plain concatenation, while the copy below uses the
            ' paths checked by RutaEnCarpeta.
            Dim ruta_amp As String = My.Computer.FileSystem.GetFileInfo(ruta_bc3).DirectoryName & "\" & cadena_aux
            pmt.SetOtrosDatos("descripParamDLL", ruta_amp)
            ' RutaEnCarpeta returns Nothing when the name resolves outside the given folder, and
            ' the copy is then skipped; an existing file in Bases is never overwritten.
            Dim ruta_origen_amp As String = RutaEnCarpeta(My.Computer.FileSystem.GetFileInfo(ruta_bc3).DirectoryName, cadena_aux)
            Dim ruta_destino_amp As String = RutaEnCarpeta(My.Application.Info.DirectoryPath & "\Bases", cadena_aux)
            If pmt.esBasePrecios And ruta_origen_amp IsNot Nothing And ruta_destino_amp IsNot Nothing Then
                If ExisteArchivo(ruta_origen_amp) Then
                    If Not ExisteArchivo(ruta_destino_amp) Then CopiarArchivo(ruta_origen_amp, ruta_destino_amp)
                End If
            End If
            OpenDLL(pmt)                                 ' Abre las DLLs para precios paramétricos
        ElseIf codificacion_dll = "1" Then                   ' La primera versión necesita una DLL por cada base
            frmMain.AsignarPorcentajeProgreso(numero_registro)
            frmMain.txtInfo.Text = "Importando BC3: Conceptos paramétricos (" & numero_registro & "/" & total_registros & ")"
            My.Application.DoEvents()
        Else
            ' 1. Localizar el concepto padre.
            If Not pmt.ExisteConcepto(cadena_aux) Then
                AddLogBC3("No existe el registro C del concepto paramétrico " & cadena_aux)
                Exit Sub
            Else

                ' 2. Obtener el concepto padre y su identificador
                Dim concepto_padre As clsConcepto = pmt.Concepto(cadena_aux)
                ' The parent must exist from an earlier ~C record and is looked up by the code as
                ' written, without the rename table; its index links every row this record
                ' creates.
                Dim id_padre As Long = concepto_padre.GetDataLong("idx")

                ' 3. Obtener el resto de campos
                campos = GetRestoCampos(campos)
                ' A remainder of just "|" means the record has no body.
                If campos = "|" Then
                    frmMain.AsignarPorcentajeProgreso(numero_registro)
                    frmMain.txtInfo.Text = "Importando BC3: Conceptos paramétricos (" & numero_registro & "/" & total_registros & ")"
                    My.Application.DoEvents()
                    pmt.ClearDataSet("Conceptos")
                    Exit Sub
                End If

                ' 4. Decodificar las expresiones algebraicas
                If juego_caracteres = "850" Then campos = ANSI_850(campos)

                If codificacion_dll = "1" Then
                    If Not concepto_padre.esCapitulo Then
                        Dim tipo As String = concepto_padre.GetDataTipo()
                        If Not tipo.Contains("P") Then
                            tipo &= "P"
                            concepto_padre.SetDataString("tipo", tipo)
                            pmt.UpdateDataSet("Conceptos")
                            pmt.ClearDataSet("Conceptos")
                            Exit Sub
                        End If
                    End If
                End If

                Select Case campos
                    Case "" : Exit Sub
                    Case "||" : Exit Sub
                    Case Else
                        ' Every CRLF becomes "|", so each original line is a separate field for
                        ' the first loop.
                        campos = campos.TrimStart(vbCrLf.ToCharArray)
                        campos = campos.Replace(vbCrLf, "|")

                        Dim sin_formula As Boolean
                        Dim lista_variables As String = ""
                        Dim secciones As String = ""
                        sin_formula = False
                        ' First loop: rebuilds the body into "secciones", one entry per statement.
                        ' Text after "#" is a comment and dropped, tabs become spaces, and blanks
                        ' beside backslashes are removed. A line starting with a backslash opens a
                        ' section that a line ending with one closes, and the lines between are
                        ' joined with CRLF. A line ending in a separator or operator is joined to
                        ' the next without "|", so "$A=1," followed by "2" becomes "$A=1,2|".
                        Do Until campos = ""
                            cadena_aux = GetCampo(campos)
                            If cadena_aux.Contains("#") Then cadena_aux = cadena_aux.Substring(0, cadena_aux.IndexOf("#"))
                            cadena_aux = cadena_aux.Replace(ChrW(9), " ").TrimEnd
                            cadena_aux = cadena_aux.Replace(" \", "\").Replace("\ ", "\")

                            If cadena_aux.Length > 0 Then
                                If cadena_aux.StartsWith("\") Then
                                    If cadena_aux.EndsWith("\") Then
                                        secciones &= cadena_aux & "|"
                                        sin_formula = False
                                    Else
                                        secciones &= cadena_aux
                                        sin_formula = True
                                    End If
                                Else
                                    If sin_formula Then
                                        secciones &= vbCrLf                        ' Nueva línea
                                        If cadena_aux.EndsWith("\") Then
                                            secciones &= cadena_aux & "|"
                                            sin_formula = False
                                        Else
                                            secciones &= cadena_aux
                                        End If
                                    ElseIf ",+-*/^@&<>=!".Contains(cadena_aux.Chars(cadena_aux.Length - 1)) Then
                                        secciones &= cadena_aux
                                    Else
                                        secciones &= cadena_aux & "|"
                                    End If
                                End If
                            End If

                            campos = GetRestoCampos(campos)
                        Loop

                        Dim contador_titulos As Integer = 0
                        Dim codigo_precio As String
                        Dim sin_titulo, tipo_variable As String
                        Dim id_descomposicion As Long
                        Dim id_hijo As Long
                        Dim linea_var As System.Data.DataRow
                        Dim resumen As String
                        Dim titulos As String = ""
                        Dim dimension As String
                        Dim en_cadena As Boolean
                        Dim parentesis As Integer
                        Dim caracter As String
                        Dim posicion_descomp As Integer = 1

                        ' Second loop: each entry is classified by its first characters. Backslash
                        ' sections become text settings or header variables, "$" assignments and
                        ' "%" definitions become Variables rows, "::" gives the unit price
                        ' expression, and "code:formula" gives a Descomposiciones row.
                        Do Until secciones = ""
                            cadena_aux = GetCampo(secciones).TrimStart
                            If cadena_aux.StartsWith("\") Then
                                cadena_aux = cadena_aux.Substring(1)
                                tipo_variable = GetSubcampo(cadena_aux)
                                ' COMENTARIO goes to the parent's observations; RESUMEN and TEXTO
                                ' become variables of those names; PLIEGO, CLAVES and COMERCIAL
                                ' sections are read and ignored.
                                If tipo_variable = "COMENTARIO" Or tipo_variable = "C" Then
                                    cadena_aux = GetRestoSubcampos(cadena_aux)
                                    resumen = GetSubcampo(cadena_aux)
                                    concepto_padre.SetDataString("observaciones", resumen)
                                ElseIf tipo_variable = "RESUMEN" Or tipo_variable = "R" Then
                                    cadena_aux = GetRestoSubcampos(cadena_aux)
                                    resumen = GetSubcampo(cadena_aux)
                                    linea_var = pmt.dataset.Tables("Variables").NewRow
                                    linea_var.BeginEdit()
                                    linea_var.Item("idx") = pmt.idx_variables
                                    linea_var.Item("id_concepto") = id_padre
                                    linea_var.Item("nombre") = "RESUMEN"
                                    linea_var.Item("valores") = resumen
                                    linea_var.EndEdit()
                                    pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                    pmt.idx_variables += 1

                                ElseIf tipo_variable = "TEXTO" Or tipo_variable = "T" Then
                                    cadena_aux = GetRestoSubcampos(cadena_aux)
                                    resumen = GetSubcampo(cadena_aux)
                                    linea_var = pmt.dataset.Tables("Variables").NewRow
                                    linea_var.BeginEdit()
                                    linea_var.Item("idx") = pmt.idx_variables
                                    linea_var.Item("id_concepto") = id_padre
                                    linea_var.Item("nombre") = "TEXTO"
                                    linea_var.Item("valores") = resumen
                                    linea_var.EndEdit()
                                    pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                    pmt.idx_variables += 1

                                ElseIf tipo_variable = "PLIEGO" Or tipo_variable = "P" Then

                                ElseIf tipo_variable = "CLAVES" Or tipo_variable = "K" Then

                                ElseIf tipo_variable = "COMERCIAL" Or tipo_variable = "F" Then

                                Else
                                    ' Crear la cabecera directamente, no es necesario que exista el valor del campo $B

                                    ' Generar un titulo sin texto
                                    sin_titulo = tipo_variable
                                    ' Any other section is a header whose first subfield is its
                                    ' title; only the first section with a given title creates
                                    ' rows, tracked in "titulos" as «title»| entries. Headers are
                                    ' named $A, $B and so on in order of appearance, and a
                                    ' matching %A, %B row lists the option letters.
                                    If Not titulos.Contains("«" & sin_titulo & "»") Then
                                        titulos &= "«" & sin_titulo & "»|"
                                        tipo_variable = "$" & Chr(65 + contador_titulos)

                                        ' Caso particular: Variable tipo "LISTA|COMOTEXTO", sin campo "$B" y con las secciones metidas en campo "$A"
                                        cadena_aux = GetRestoSubcampos(cadena_aux)
                                        Dim valores_ As String = ""
                                        Dim num_vars As Integer = 0
                                        Dim var As String = ""
                                        Dim letra_var As String
                                        Do While cadena_aux.Length > 0
                                            Dim val_aux As String = GetSubcampo(cadena_aux).TrimStart
                                            ' An option written as "!x value" names its letter
                                            ' explicitly; otherwise letters follow position.
                                            ' Example: \ANCHO\!m 1 m\2 m\ gives letters "m|b" and
                                            ' values "1 m|2 m", because the second option sits at
                                            ' index 1.
                                            If val_aux.StartsWith("!") Then              ' Se ha indicado el nombre de la variable o formula, sólo se almacena el valor
                                                letra_var = val_aux.Substring(1, 1)
                                                val_aux = val_aux.Substring(2).TrimStart
                                            Else
                                                letra_var = Chr(97 + num_vars)
                                            End If
                                            var &= letra_var & "|"
                                            valores_ &= val_aux & "|"
                                            cadena_aux = GetRestoSubcampos(cadena_aux)
                                            num_vars += 1
                                        Loop
                                        var = var.TrimEnd("|".ToCharArray)
                                        valores_ = valores_.TrimEnd("|".ToCharArray)

                                        ' Variable de cabecera (importación sin $B)
                                        Dim titulo As String = sin_titulo
                                        linea_var = pmt.dataset.Tables("Variables").NewRow
                                        linea_var.BeginEdit()
                                        linea_var.Item("idx") = pmt.idx_variables
                                        linea_var.Item("id_concepto") = id_padre
                                        linea_var.Item("nombre") = tipo_variable
                                        linea_var.Item("titulo") = titulo
                                        linea_var.Item("valores") = valores_
                                        linea_var.EndEdit()
                                        pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                        pmt.idx_variables += 1

                                        ' Caso especial (creación express de lista y tabla)
                                        tipo_variable = "%" & Chr(65 + contador_titulos)
                                        linea_var = pmt.dataset.Tables("Variables").NewRow
                                        linea_var.BeginEdit()
                                        linea_var.Item("idx") = pmt.idx_variables
                                        linea_var.Item("id_concepto") = id_padre
                                        linea_var.Item("nombre") = tipo_variable
                                        linea_var.Item("titulo") = titulo
                                        linea_var.Item("valores") = var
                                        linea_var.EndEdit()
                                        pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                        pmt.idx_variables += 1
                                        contador_titulos += 1
                                    End If
                                End If

                            Else
                                ' Comprobar si es un costes paramétricos ($)
                                If cadena_aux.StartsWith("$") And cadena_aux.Contains("=") Then

                                    ' Variable de coste paramétrico
                                    tipo_variable = cadena_aux.Substring(0, cadena_aux.IndexOf("=")).TrimEnd
                                    ' A "$" line with "=" defines a parameter variable: the text
                                    ' before "=" is its name, with an optional dimension in
                                    ' parentheses that is stored with commas turned into "x".
                                    cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf("=") + 1).TrimStart
                                    lista_variables = cadena_aux

                                    ' With a dimension, the values are split on commas outside
                                    ' quotes and parentheses; quotes are kept, while parentheses
                                    ' and the commas inside them are dropped. Example:
                                    ' $T(3)="a,b",2,3 gives the name $T, the dimension "3" and the
                                    ' values "a,b"|2|3 with the quotes kept.
                                    If tipo_variable.Contains("(") Then
                                        dimension = tipo_variable.Substring(tipo_variable.IndexOf("(") + 1).TrimEnd(")".ToCharArray)
                                        tipo_variable = tipo_variable.Substring(0, tipo_variable.IndexOf("("))
                                        lista_variables = ""
                                        en_cadena = False
                                        parentesis = 0
                                        Do Until cadena_aux = ""
                                            caracter = cadena_aux.Chars(0)
                                            If caracter = ChrW(34) Then
                                                en_cadena = Not en_cadena
                                                lista_variables &= caracter
                                            ElseIf caracter = "(" And Not en_cadena Then
                                                parentesis += 1
                                            ElseIf caracter = ")" And Not en_cadena Then
                                                parentesis -= 1
                                            ElseIf caracter = "," And Not en_cadena Then
                                                If parentesis = 0 Then lista_variables &= "|"
                                            Else
                                                lista_variables &= caracter
                                            End If
                                            cadena_aux = cadena_aux.Substring(1)
                                        Loop
                                    Else
                                        dimension = ""
                                    End If

                                    ' Eliminar espacios al principio y final de "|"
                                    lista_variables = lista_variables.Replace(" |", "|").Replace("| ", "|")

                                    ' Crear la variable
                                    linea_var = pmt.dataset.Tables("Variables").NewRow
                                    linea_var.BeginEdit()
                                    linea_var.Item("idx") = pmt.idx_variables
                                    linea_var.Item("id_concepto") = id_padre
                                    linea_var.Item("nombre") = tipo_variable
                                    linea_var.Item("valores") = lista_variables
                                    linea_var.Item("dimension") = dimension.Replace(",", "x")
                                    linea_var.EndEdit()
                                    pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                    pmt.idx_variables += 1
                                Else
                                    ' Blanks are removed from the remaining kinds of line before
                                    ' they are classified.
                                    cadena_aux = cadena_aux.Replace(" ", "")
                                    ' "::" introduces the parent's own unit price expression,
                                    ' stored as the PRECIO variable.
                                    If cadena_aux.StartsWith("::") Then
                                        ' Precio unitario del concepto paramétrico (no sobrecargado)
                                        linea_var = pmt.dataset.Tables("Variables").NewRow
                                        linea_var.BeginEdit()
                                        linea_var.Item("idx") = pmt.idx_variables
                                        linea_var.Item("id_concepto") = id_padre
                                        linea_var.Item("nombre") = "PRECIO"
                                        linea_var.Item("valores") = cadena_aux.Substring(2)
                                        linea_var.EndEdit()
                                        pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                        pmt.idx_variables += 1

                                    ElseIf cadena_aux.Contains(":") Then
                                        ' Comprobar si es una formula
                                        codigo_precio = cadena_aux.Substring(0, cadena_aux.IndexOf(":"))
                                        cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(":") + 1)
                                        lista_variables = cadena_aux

                                        ' "code:formula" becomes a decomposition line at the next
                                        ' position, numbered from 1 within this record. A known
                                        ' code links to that concept; "%" and unknown codes get
                                        ' child 0 and keep the code in the conditions column, with
                                        ' the formula stored as written.
                                        If codigo_precio = "%" Then
                                            id_hijo = 0
                                            tipo_variable = "%"
                                        Else
                                            If pmt.ExisteConcepto(codigo_precio) Then
                                                id_hijo = pmt.Concepto(codigo_precio).GetDataLong("idx")
                                                tipo_variable = ""
                                            Else
                                                id_hijo = 0
                                                tipo_variable = codigo_precio
                                            End If
                                        End If
                                        id_descomposicion = pmt.idx_descomposiciones
                                        Dim linea_descomp As System.Data.DataRow = pmt.dataset.Tables("Descomposiciones").NewRow
                                        linea_descomp.BeginEdit()
                                        linea_descomp.Item("idx") = id_descomposicion
                                        linea_descomp.Item("padre") = id_padre
                                        linea_descomp.Item("hijo") = id_hijo
                                        linea_descomp.Item("posicion") = posicion_descomp
                                        linea_descomp.Item("fecha") = Now()
                                        linea_descomp.Item("formula") = lista_variables
                                        linea_descomp.Item("condiciones") = tipo_variable
                                        linea_descomp.EndEdit()
                                        pmt.dataset.Tables("Descomposiciones").Rows.Add(linea_descomp)
                                        pmt.idx_descomposiciones += 1
                                        posicion_descomp += 1
                                    Else
                                        ' "%" lines define lists and tables with the same
                                        ' splitting as "$" variables, except that blanks were
                                        ' already removed.
                                        If cadena_aux.StartsWith("%") Then
                                            ' Definición de listas y tablas (una línea)
                                            tipo_variable = cadena_aux.Substring(0, cadena_aux.IndexOf("="))
                                            cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf("=") + 1)
                                            If tipo_variable.Contains("(") Then
                                                dimension = tipo_variable.Substring(tipo_variable.IndexOf("(") + 1).TrimEnd(")".ToCharArray)
                                                tipo_variable = tipo_variable.Substring(0, tipo_variable.IndexOf("("))
                                                en_cadena = False
                                                parentesis = 0
                                                lista_variables = ""
                                                Do Until cadena_aux = ""
                                                    caracter = cadena_aux.Chars(0)
                                                    If caracter = ChrW(34) Then
                                                        en_cadena = Not en_cadena
                                                        lista_variables &= caracter
                                                    ElseIf caracter = "(" And Not en_cadena Then
                                                        parentesis += 1
                                                    ElseIf caracter = ")" And Not en_cadena Then
                                                        parentesis -= 1
                                                    ElseIf caracter = "," And Not en_cadena Then
                                                        If parentesis = 0 Then lista_variables &= "|"
                                                    Else
                                                        lista_variables &= caracter
                                                    End If
                                                    cadena_aux = cadena_aux.Substring(1)
                                                Loop
                                            Else
                                                dimension = ""
                                                lista_variables = cadena_aux
                                            End If

                                            ' Crear la variable
                                            linea_var = pmt.dataset.Tables("Variables").NewRow
                                            linea_var.BeginEdit()
                                            linea_var.Item("idx") = pmt.idx_variables
                                            linea_var.Item("id_concepto") = id_padre
                                            linea_var.Item("nombre") = tipo_variable
                                            linea_var.Item("valores") = lista_variables
                                            linea_var.Item("dimension") = dimension.Replace(",", "x")
                                            linea_var.EndEdit()
                                            pmt.dataset.Tables("Variables").Rows.Add(linea_var)
                                            pmt.idx_variables += 1
                                        End If
                                    End If
                                End If
                            End If
                            secciones = GetRestoCampos(secciones)

                            My.Application.DoEvents()
                        Loop

                        frmMain.AsignarPorcentajeProgreso(numero_registro)
                        frmMain.txtInfo.Text = "Importando BC3: Conceptos paramétricos (" & numero_registro & "/" & total_registros & ")"
                        My.Application.DoEvents()

                        ' Each parametric record is written and cleared on its own, so memory
                        ' holds one record's rows at a time.
                        pmt.UpdateDataSet("Conceptos")
                        pmt.UpdateDataSet("Descomposiciones")
                        pmt.UpdateDataSet("Variables")
                        pmt.ClearDataSet("Conceptos")
                        pmt.ClearDataSet("Descomposiciones")
                        pmt.ClearDataSet("Variables")

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attaches a ~T long text to its concept. The code is cleaned and cut to 20 characters as in
    ''' ProcesarRegistroC; a "##" code means the root, whose text is stored as the "T##" setting
    ''' instead. The existence check uses the code as read, the rename table then picks the stored
    ''' concept, and each text is written and cleared at once.
    ''' </summary>
    Public Sub ProcesarRegistroT(ByRef campos As String)

        Dim cadena_campo As String
        Dim codigo_texto As String
        Dim campo_texto As String
        Dim cadena_aux As String = "~T|" & campos
        Dim concepto As clsConcepto
        Dim p As Integer

        ' Obtener el código del concepto
        cadena_campo = GetCampo(campos)
        Dim texto_principal As Boolean = cadena_campo.Contains("##")

        codigo_texto = cadena_campo.Replace("#", "").TrimEnd.Replace(" ", "_")                        ' Truncar caracteres vacíos al final del código
        If codigo_texto.Length > 20 Then codigo_texto = codigo_texto.Substring(0, 20)

        frmMain.AsignarPorcentajeProgreso(numero_registro)
        frmMain.txtInfo.Text = "Importando BC3: Textos (" & numero_registro & "/" & total_registros & ")"

        ' Obtener el campo texto
        campos = GetRestoCampos(campos)
        campo_texto = GetCampo(campos).Replace("'", ".")
        If juego_caracteres = "850" Then campo_texto = ANSI_850(campo_texto)

        If Not texto_principal Then
            If Not pmt.ExisteConcepto(codigo_texto) Then
                AddLogBC3("Error en registro T (no existe el concepto): " & cadena_aux)
                Exit Sub
            End If

            ' Búsqueda de nuevos códigos
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = codigo_texto Then codigo_texto = reemplazos(p).codigo_nuevo
                Next
            End If

            concepto = pmt.Concepto(codigo_texto)
            concepto.SetDataString("textolargo", campo_texto)
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")
        Else
            pmt.SetOtrosDatos("T##", campo_texto)
        End If

    End Sub

    ''' <summary>
    ''' Routes a ~D record by its parent. A parent already in descomposiciones_importadas is only
    ''' logged. When no root is known and the file name starts with the parent code, that concept
    ''' becomes the entry point: a chapter is placed at the top level and decomposed, while any
    ''' other concept is first placed under a synthetic "_RAIZ_" chapter. A parent equal to the root
    ''' code lists the top-level chapters. Any other existing parent is decomposed as a chapter or
    ''' as a priced concept, and tables are written and cleared after each record.
    ''' </summary>
    Public Sub ProcesarRegistroD(ByRef campos As String)

        Dim cadena_aux As String = "~D|" & campos
        Dim codigo_padre As String
        Dim concepto_padre As clsConcepto
        Dim p As Integer
        Dim cadena_aux2 As String

        ' 1. Obtener el código del padre.
        If GetCampo(campos).Contains("##") Then
            ' "##" stands for the root, whose code ProcesarRegistroC kept without marks.
            codigo_padre = codigo_raiz
        Else
            codigo_padre = GetCampo(campos).Replace("#", "").TrimEnd.Replace(" ", "_")
        End If

        frmMain.AsignarPorcentajeProgreso(numero_registro)
        frmMain.txtInfo.Text = "Importando BC3: Descomposiciones (" & numero_registro & "/" & total_registros & ")"

        ' Obtener el campo de la descomposición.
        campos = GetRestoCampos(campos)
        campos = GetCampo(campos)

        ' ¿Se trata del concepto base?
        If descomposiciones_importadas.Contains("<" & codigo_padre & ">") Then
            AddLogBC3("Error en registro D (repetido): " & cadena_aux)
        ElseIf codigo_raiz = Nothing And My.Computer.FileSystem.GetFileInfo(ruta_bc3).Name.StartsWith(codigo_padre) Then

            ' ¿Existe el padre?
            If Not pmt.ExisteConcepto(codigo_padre) Then
                AddLogBC3("Error en registro D (no existe concepto): " & cadena_aux)
                Exit Sub
            End If

            concepto_padre = pmt.Concepto(codigo_padre)
            ' In append mode ProcesarRegistroD_Partida runs first for any parent. A chapter with
            ' the grid at its root "/" is registered at the top level and decomposed; elsewhere it
            ' is pasted under the active grid node, using the concept whose code equals texto_raiz
            ' when one exists, unless mixing is disallowed and the active concept already holds
            ' subchapters. Non-chapters are just pasted.
            If agregando_bc3 Then
                ProcesarRegistroD_Partida(concepto_padre, campos)
                If concepto_padre.esCapitulo Then
                    If ruta_grid1 = "/" Then
                        ProcesarRegistroD_Raiz(codigo_padre & "\1\0\|")
                        ProcesarRegistroD_Capitulo(concepto_padre, campos)
                    Else
                        If texto_raiz <> "" Then
                            Dim id_concepto_aux As Long = CLng(GetLastNode(ruta_grid1))
                            If Not permitir_mezclar And pmt.Concepto(id_concepto_aux).contieneSubcapitulos Then
                                ' Hay un capítulo escrito y mezclado partidas con subcapítulos
                                frmGrid1.PegarConcepto(codigo_padre)
                            Else
                                If pmt.ExisteConcepto(texto_raiz) Then
                                    frmGrid1.PegarConcepto(texto_raiz)
                                Else
                                    frmGrid1.PegarConcepto(codigo_padre)
                                End If
                            End If
                        Else
                            frmGrid1.PegarConcepto(codigo_padre)
                        End If
                    End If
                Else
                    frmGrid1.PegarConcepto(codigo_padre)
                End If

            Else
                If Not concepto_padre.esCapitulo Then

                    ' La primera partida se cuelga de un capítulo raíz creado al efecto
                    codigo_raiz = "_RAIZ_"
                    ' Setting codigo_raiz first keeps later ~D records out of this branch. The
                    ' constructed record makes ProcesarRegistroC create a chapter "_RAIZ_" whose
                    ' summary is the parent code; the "\1\0\" triple gives factor 1 and quantity
                    ' 0. The chapter is then placed at the top level, the parent becomes its only
                    ' child, and finally the parent's own lines are read.
                    cadena_aux2 = "_RAIZ_#||" & codigo_padre & "|0.00\|\|0|"
                    ProcesarRegistroC(cadena_aux2)
                    ProcesarRegistroD_Raiz("_RAIZ_\1\0\|")
                    Dim Capitulo_raiz As clsConcepto = pmt.Concepto("_RAIZ_")
                    cadena_aux2 = codigo_padre & "\1\0\|"
                    ProcesarRegistroD_Capitulo(Capitulo_raiz, cadena_aux2)
                    ProcesarRegistroD_Partida(concepto_padre, campos)
                Else
                    ' Es un capítulo
                    ProcesarRegistroD_Raiz(codigo_padre & "\1\0\|")
                    ProcesarRegistroD_Capitulo(concepto_padre, campos)
                End If
            End If

            ' Actualización de la tabla Descomposiciones
            pmt.UpdateDataSet("Descomposiciones")
            pmt.ClearDataSet("Descomposiciones")

            ' Actualización de la tabla Conceptos
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")

        ElseIf codigo_padre = codigo_raiz Then

            ' The root's lines are the top-level chapters of the budget.
            ProcesarRegistroD_Raiz(campos)

            ' Actualización de la tabla Descomposiciones
            pmt.UpdateDataSet("Descomposiciones")
            pmt.ClearDataSet("Descomposiciones")

            ' Actualización de la tabla Conceptos
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")

        Else
            ' 2. El padre no se importa si no existe
            If Not pmt.ExisteConcepto(codigo_padre) Then
                AddLogBC3("Error en registro D (no existe concepto): " & cadena_aux)
                Exit Sub
            End If

            ' Existence was checked with the code as read; the rename table then picks the concept
            ' actually stored.
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = codigo_padre Then codigo_padre = reemplazos(p).codigo_nuevo
                Next
            End If

            concepto_padre = pmt.Concepto(codigo_padre)
            ' Chapters list subchapters or items with quantities, while other concepts list priced
            ' components, so the two need different processing.
            If concepto_padre.esCapitulo Then
                ProcesarRegistroD_Capitulo(concepto_padre, campos)
                descomposiciones_importadas &= "<" & codigo_padre & ">"
            Else
                ProcesarRegistroD_Partida(concepto_padre, campos)
                descomposiciones_importadas &= "<" & codigo_padre & ">"
            End If

            ' Actualización de las tablas
            pmt.UpdateDataSet("Descomposiciones")
            pmt.ClearDataSet("Descomposiciones")
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")
        End If
    End Sub

    ''' <summary>
    ''' Places the root's children at the top level of the budget, under parent 0. The field is a
    ''' list of code\factor\quantity triples, but only the code is used here. Chapters get top-level
    ''' lines carrying their own price, numbered from 1 in file order; unknown codes are logged and
    ''' skipped. Non-chapter children are logged and collected, then placed under a new "_C01_"
    ''' chapter added after the last top-level chapter. In append mode nothing is created and
    ''' children are pasted into the open grid instead.
    ''' </summary>
    Public Sub ProcesarRegistroD_Raiz(ByVal campos As String)
        ' En este proceso se crea la jerarquía de conceptos.

        Dim cadena_aux As String = "~D|" & campos
        Dim cadena_subcampos As String
        Dim concepto As clsConcepto
        Dim id_hijo As Long
        Dim id_nuevo_padre As Long
        Dim importe As Decimal
        Dim partida As clsPartida
        Dim posicion As Integer = 1
        Dim nuevos_capitulos() As Long = Nothing
        Dim total_nuevos_capitulos As Integer = 0

        ' Para cada partida (o subcapítulo)
        Do Until campos = ""
            ' Búsqueda del hijo
            cadena_subcampos = GetSubcampo(campos).Replace("#", "").Trim.Replace(" ", "_")
            If Not pmt.ExisteConcepto(cadena_subcampos) Then
                AddLogBC3("Error en registro D (no existe concepto): " & cadena_aux)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
            Else
                concepto = pmt.Concepto(cadena_subcampos)
                id_hijo = concepto.GetDataLong("idx")
                ' Every child found counts one more use of its concept.
                concepto.Sumar1Aparicion()

                If concepto.esCapitulo Then
                    campos = GetRestoSubcampos(campos)
                    campos = GetRestoSubcampos(campos)
                    campos = GetRestoSubcampos(campos)
                    If agregando_bc3 Then
                        ' With the grid at its root, a chapter is pasted only when it is not
                        ' already under a top-level chapter.
                        If ruta_grid1 = "/" Then
                            If Not concepto.tienePadreCapituloRaiz Then
                                frmGrid1.PegarConcepto(cadena_subcampos)
                            End If
                        Else
                            If texto_raiz <> "" Then
                                Dim id_concepto_aux As Long = CLng(GetLastNode(ruta_grid1))
                                If Not permitir_mezclar And pmt.Concepto(id_concepto_aux).contieneSubcapitulos Then
                                    ' Hay un capítulo escrito y mezclado partidas con subcapítulos
                                    frmGrid1.PegarConcepto(cadena_subcampos)
                                Else
                                    If pmt.ExisteConcepto(texto_raiz) Then
                                        frmGrid1.PegarConcepto(texto_raiz)
                                    Else
                                        frmGrid1.PegarConcepto(cadena_subcampos)
                                    End If
                                End If

                            Else
                                frmGrid1.PegarConcepto(cadena_subcampos)
                            End If
                        End If

                    Else
                        ' Crear el capítulo
                        id_nuevo_padre = pmt.CrearNuevaPartida(0, id_hijo, posicion)
                        partida = pmt.Partida(id_nuevo_padre)
                        importe = concepto.GetDataPrecio
                        partida.SetDataDecimal("imp_real", importe)
                        partida.SetDataString("porcentaje", "0 %")
                        posicion += 1
                    End If

                Else
                    If agregando_bc3 Then
                        ' La raíz estará vacía
                        frmGrid1.PegarConcepto(cadena_subcampos)
                        campos = GetRestoSubcampos(campos)
                        campos = GetRestoSubcampos(campos)
                        campos = GetRestoSubcampos(campos)
                    Else
                        ' Guardar todas las partidas, excepto los capítulos
                        AddLogBC3("Error en registro D (codigo hijo incorrecto):" & cadena_aux)
                        ' Collected indexes keep file order and become positions 1 to n inside the
                        ' added chapter.
                        ReDim Preserve nuevos_capitulos(total_nuevos_capitulos)
                        nuevos_capitulos(total_nuevos_capitulos) = concepto.GetDataLong("idx")
                        total_nuevos_capitulos += 1
                        campos = GetRestoSubcampos(campos)
                        campos = GetRestoSubcampos(campos)
                        campos = GetRestoSubcampos(campos)
                    End If
                End If
            End If
        Loop

        If agregando_bc3 Then Exit Sub

        ' Insertar las partidas obviadas al final del presupuesto
        ' en un nuevo capítulo
        If total_nuevos_capitulos > 0 Then
            Dim id_nuevo_capitulo As Long = pmt.CrearNuevoConcepto()
            Dim nuevo_concepto As clsConcepto = pmt.Concepto(id_nuevo_capitulo)
            nuevo_concepto.SetDataString("codigo", "_C01_")
            nuevo_concepto.SetDataString("textocorto", "PARTIDAS DEL PRESUPUESTO")
            nuevo_concepto.SetDataBoolean("esCap", True)
            nuevo_concepto.SetDataBoolean("conSC", False)
            nuevo_concepto.SetDataInteger("uso", 1)
            pmt.CrearNuevaPartida(0, id_nuevo_capitulo, posicion)
            For posicion = 1 To total_nuevos_capitulos
                pmt.CrearNuevaPartida(id_nuevo_capitulo, nuevos_capitulos(posicion - 1), posicion)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the children of a chapter from code\factor\quantity triples. Child chapters get a line
    ''' carrying their price, and items get a line whose amount is the rounded factor times quantity
    ''' times price. It also notes whether chapters and items are mixed, sets the parent's
    ''' subchapter flag, and stops the whole record on a self-reference or, outside price bases, on
    ''' a percentage code that does not start with the parent code.
    ''' </summary>
    Public Sub ProcesarRegistroD_Capitulo(ByRef concepto_padre As clsConcepto, ByRef campos As String)

        Dim primera_lectura_cap As Boolean = False
        Dim importe_capitulo As Decimal = 0
        Dim cant_aux As String
        Dim cadena_aux As String = "~D|" & campos
        Dim cant_real As Decimal
        Dim partida_concepto As String
        Dim mezcla_capitulos_partidas As Boolean = False
        Dim concepto As clsConcepto
        Dim es_capitulo As Boolean
        Dim cantidad_excel As Decimal
        Dim id_capitulo As Long
        Dim id_padre As Long = concepto_padre.GetDataLong("idx")
        Dim cadena_padre As String = concepto_padre.GetDataCodigo
        Dim id_partida As Long
        Dim importe_partida As Decimal
        Dim posicion As Integer
        Dim importe, cantidad, cant_partida As Decimal
        Dim p As Integer

        ' Numero de elementos
        If agregando_bc3 And pmt.ExisteConcepto(cadena_padre) Then
            ' When appending to an existing chapter, numbering continues after its current
            ' children.
            posicion = pmt.Concepto(cadena_padre).Descomposicion.numeroHijos + 1
        Else
            posicion = 1
        End If

        While campos <> ""

            ' 1. Obtener el concepto componente (si no existe no se tiene en cuenta)
            partida_concepto = GetSubcampo(campos).Replace("#", "").Trim.Replace(" ", "_")
            ' Every triple, skipped ones included, advances posicion at the bottom of the loop, so
            ' a skipped child leaves a gap in the numbering.
            If Not pmt.ExisteConcepto(partida_concepto) Then
                AddLogBC3("Error en registro D (no existe concepto): " & cadena_aux)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)

            ElseIf agregando_bc3 And concepto_padre.tieneHijo(partida_concepto) Then
                ' Si se está añadiendo un nuevo BC3 y la partida ya pertenece a la descomposición
                ' del concepto no se vuelve a añadir.
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)

            Else

                ' Búsqueda del hijo después de haber tenido en cuenta posibles cambios de código del precio
                If Not reemplazos Is Nothing Then
                    For p = 0 To reemplazos.Length - 1
                        If reemplazos(p).codigo_original = partida_concepto Then partida_concepto = reemplazos(p).codigo_nuevo
                    Next
                End If
                concepto = pmt.Concepto(partida_concepto)

                ' Identificación del hijo
                id_capitulo = concepto.GetDataLong("idx")
                concepto.Sumar1Aparicion()
                es_capitulo = concepto.esCapitulo
                mezcla_capitulos_partidas = mezcla_capitulos_partidas Or es_capitulo
                ' With indirect costs active, item prices are raised by that percentage just
                ' below; example: 100 with 3 gives 103.00 at decDUO. Chapters keep their price.
                importe = concepto.GetDataPrecio

                ' 2. Aplicar los costes indirectos y obtener el factor
                If costes_indirectos <> 0 And Not es_capitulo Then importe = RoundDec(importe * (1 + costes_indirectos / 100), decDUO)
                campos = GetRestoSubcampos(campos)
                cant_aux = GetSubcampo(campos)
                ' The factor defaults to 1 when empty or zero and is rounded to decDFS; any factor
                ' other than 1 sets the "con_factor" setting.
                If cant_aux = "" Then
                    cantidad_excel = 1
                Else
                    cantidad_excel = TDec(cant_aux)
                    If cantidad_excel = 0 Then cantidad_excel = 1
                    cantidad_excel = RoundDec(cantidad_excel, decDFS)
                    If cantidad_excel <> 1 Then pmt.SetOtrosDatos("con_factor", "SI")
                End If

                ' 3. Obtener la cantidad
                campos = GetRestoSubcampos(campos)
                cant_aux = GetSubcampo(campos)
                If cant_aux = "" Then
                    cantidad = 1
                Else
                    cantidad = RoundDec(TDec(cant_aux), decDS)
                End If
                campos = GetRestoSubcampos(campos)

                ' Detectar error cíclico
                If partida_concepto = cadena_padre Then
                    ' A child equal to its parent ends the record here, so its remaining children
                    ' are not added.
                    AddLogBC3("Error en registro D (bucle): " & cadena_aux)
                    Exit Sub
                End If

                If (partida_concepto.Contains("%") Or partida_concepto.Contains("&")) And Not partida_concepto.StartsWith(cadena_padre) And Not pmt.esBasePrecios Then
                    AddLogBC3("Error de jerarquía (padre/hijo): (" & cadena_padre & "/" & partida_concepto & ")")
                    Exit Sub
                End If

                ' 4. Crear la partida
                If es_capitulo Then
                    ' A chapter child in first position marks the parent as having subchapters;
                    ' one that follows an item also logs the mix and allows mixing in the
                    ' settings.
                    If posicion = 1 Then
                        concepto_padre.SetDataBoolean("conSC", True)
                    ElseIf primera_lectura_cap Then
                        AddLogBC3("En el capítulo " & cadena_padre & " se mezclan partidas con subcapítulos.")
                        pmt.SetOtrosDatos("permitirMezclar", "SI")
                        concepto_padre.SetDataBoolean("conSC", True)
                    End If
                    id_partida = pmt.CrearNuevaPartida(id_padre, id_capitulo, posicion)
                    If Not pmt.esBasePrecios Then
                        pmt.Partida(id_partida).SetDataDecimal("imp_real", importe)
                        importe_capitulo += importe
                    End If
                Else
                    If mezcla_capitulos_partidas Then
                        AddLogBC3("En el capítulo " & cadena_padre & " se mezclan partidas con subcapítulos.")
                        pmt.SetOtrosDatos("permitirMezclar", "SI")
                    End If
                    primera_lectura_cap = True
                    id_partida = pmt.CrearNuevaPartida(id_padre, id_capitulo, posicion)
                    If Not pmt.esBasePrecios Then
                        With pmt.Partida(id_partida)
                            cant_real = cantidad
                            ' Example: factor 2, quantity 1.5 and price 10.00 with two decimals
                            ' give a quantity of 3.00 and an amount of 30.00. The stored cant_real
                            ' is the quantity without the factor, which is kept in its own column.
                            cant_partida = RoundDec(cantidad_excel * cantidad, decDS)
                            importe_partida = RoundDec(cant_partida * importe, decDC)
                            .SetDataDecimal("factor", cantidad_excel)
                            .SetDataDecimal("cant_real", cant_real)
                            .SetDataDecimal("imp_real", importe_partida)
                            .SetDataString("porcentaje", "0 %")
                            importe_capitulo += importe_partida
                        End With
                    End If
                End If
            End If
            posicion += 1
        End While
    End Sub

    ''' <summary>
    ''' Builds the decomposition of a priced concept from code\factor\yield triples and recomputes
    ''' its price. Missing children are created as parametric instances when a six-character family
    ''' with "$" exists, or as placeholders. Percentage children apply their rate to an amount taken
    ''' from earlier lines; others multiply factor, yield and price. The line amounts are summed,
    ''' rounded by the rules at the end and replace the parent's price when they differ.
    ''' </summary>
    Public Sub ProcesarRegistroD_Partida(ByRef concepto_padre As clsConcepto, ByRef campos As String)

        Dim cadena_aux As String
        Dim cadena_campos As String
        Dim cantidad_excel, cantidad, importe, importe_partida As Decimal
        Dim codigo_concepto As String
        Dim concepto As clsConcepto
        Dim es_capitulo As Boolean
        Dim partida_concepto As String
        Dim mascara As String
        Dim id_hijo As Long
        Dim cadena_variables As String
        Dim ud As String
        Dim nombre_concepto As String
        Dim id_padre As Long
        Dim cadena_padre As String
        Dim id_descomposicion As Long
        Dim importe_CI As Decimal
        Dim importe_total As Decimal
        Dim importe_acumulado As Decimal
        Dim precio_concepto As Decimal
        Dim porcentaje_partida As Decimal
        Dim precio_padre As Decimal
        Dim uso As Integer
        Dim posicion As Integer

        ' The parametric environment is opened here when a description file is set, and closed at
        ' the end and before each early exit.
        If pmt.GetOtrosDatos("descripParamDLL", "") <> "" Then OpenDLL(pmt)                                 ' Abrir el entorno de costes parametricos

        id_padre = concepto_padre.GetDataLong("idx")
        cadena_padre = concepto_padre.GetDataCodigo
        posicion = 1
        importe_total = 0
        importe_acumulado = 0
        cadena_campos = campos

        Do Until campos = ""

            ' 1. Obtener el código del concepto componente
            codigo_concepto = GetSubcampo(campos).Replace("#", "").Trim.Replace(" ", "_")
            campos = GetRestoSubcampos(campos)

            ' 2. Recuperar el factor
            cadena_aux = GetSubcampo(campos)
            If cadena_aux = "" Then
                cantidad_excel = 1
            Else
                cantidad_excel = TDec(cadena_aux)
                ' A zero factor is treated as 1, like an empty one.
                If cantidad_excel = 0 Then cantidad_excel = 1
                cantidad_excel = RoundDec(cantidad_excel, decDFS)
                If cantidad_excel <> 1 Then pmt.SetOtrosDatos("con_factor", "SI")
            End If

            ' 3. Obtener el rendimiento
            campos = GetRestoSubcampos(campos)
            cadena_aux = GetSubcampo(campos)
            ' An empty yield counts as 1; other yields are rounded to decDRS.
            If cadena_aux = "" Then
                cantidad = 1                                                  ' Si no hay cantidad es igual a 1
            Else
                cantidad = RoundDec(TDec(cadena_aux), decDRS)
            End If
            campos = GetRestoSubcampos(campos)

            If Not pmt.ExisteConcepto(codigo_concepto) Then
                ' Parametric instance codes are a six-character family code followed by parameter
                ' letters. Example: "ABC123xY" is looked up as family "ABC123$"; if it exists, the
                ' letters are lower-cased to "xy", the instance "ABC123xy" is generated, and the
                ' record stops if that concept still does not exist.
                If codigo_concepto.Length > 6 Then
                    nombre_concepto = codigo_concepto.Substring(0, 6) & "$"
                    If pmt.ExisteConcepto(nombre_concepto) Then
                        cadena_variables = codigo_concepto.Substring(6).ToLower
                        codigo_concepto = codigo_concepto.Substring(0, 6) & cadena_variables

                        ' Ya existe el concepto paramétrico pero no su instancia
                        If pmt.GetOtrosDatos("descripParamDLL", "") <> "" Then
                            pmt.GenerarInstanciaPrecioParametricoDLL(nombre_concepto, cadena_variables)
                        Else
                            pmt.GenerarInstanciaPrecioParametrico(nombre_concepto, cadena_variables)
                        End If

                        If Not pmt.ExisteConcepto(codigo_concepto) Then
                            AddLogBC3("Error al generar el concepto paramétrico): (" & cadena_padre & "/" & codigo_concepto & ")")
                            If pmt.GetOtrosDatos("descripParamDLL", "") <> "" Then CloseDLL()
                            Exit Sub
                        End If
                    Else
                        ' Without a family, a bare concept is created with this code so the line
                        ' can still be stored; for short codes an empty one is replaced by "_"
                        ' plus the new index.
                        AddLogBC3("Falta registro C: " & codigo_concepto)
                        id_hijo = pmt.CrearNuevoConcepto()
                        concepto = pmt.Concepto(id_hijo)
                        concepto.SetDataString("codigo", codigo_concepto)
                    End If
                Else
                    AddLogBC3("Falta registro C: " & codigo_concepto)
                    id_hijo = pmt.CrearNuevoConcepto()
                    If codigo_concepto = "" Then codigo_concepto = "_" & id_hijo
                    concepto = pmt.Concepto(id_hijo)
                    concepto.SetDataString("codigo", codigo_concepto)
                End If
            End If

            ' Crear partida
            partida_concepto = codigo_concepto

            ' A generic "%" child is replaced by a numbered concept named from the yield times
            ' 10000, padded to four digits with zeros. Example: yield 0.03 gives 300 and the code
            ' "%N0300", created from the "%" template with that yield as its price.
            If codigo_concepto = "%" Then
                concepto = pmt.Concepto("%")

                ud = concepto.GetDataUnidades
                If ud = "" Then ud = "%"

                nombre_concepto = concepto.GetDataTextoCorto

                codigo_concepto = "%N" & CStr(RoundDec(10000 * cantidad, 0)).PadLeft(4).Replace(" ", "0")

                If Not pmt.ExisteConcepto(codigo_concepto) Then
                    porcentaje_partida = cantidad
                    id_hijo = pmt.CrearNuevoConcepto()
                    concepto = pmt.Concepto(id_hijo)
                    concepto.SetDataString("codigo", codigo_concepto)
                    concepto.SetDataInteger("uso", 0)
                    concepto.SetDataString("ud", ud)
                    concepto.SetDataString("textocorto", nombre_concepto)
                    concepto.SetDataDecimal("precio", porcentaje_partida)
                End If
            End If

            concepto = pmt.Concepto(codigo_concepto)
            id_hijo = concepto.GetDataLong("idx")
            concepto.Sumar1Aparicion()

            es_capitulo = concepto.esCapitulo
            precio_concepto = concepto.GetDataPrecio

            ' 4. Crear la partida
            If es_capitulo Then
                ' A chapter as a component is a hierarchy error and a self-reference a cycle; both
                ' stop the whole record, leaving lines already added in place.
                AddLogBC3("Error de jerarquía (padre/hijo): (" & cadena_padre & "/" & codigo_concepto & ")")
                If pmt.GetOtrosDatos("descripParamDLL", "") <> "" Then CloseDLL()
                Exit Sub
            ElseIf codigo_concepto = cadena_padre Then
                AddLogBC3("Error cíclico (padre/hijo): (" & cadena_padre & "/" & codigo_concepto & ")")
                If pmt.GetOtrosDatos("descripParamDLL", "") <> "" Then CloseDLL()
                Exit Sub
            ElseIf concepto.esPorcentaje Then

                ' Calcular el porcentaje
                porcentaje_partida = cantidad
                ' When the line's rate differs from the concept's price and the concept is used
                ' elsewhere (use above 1), this use moves to a numbered variant, reused if
                ' present; example: "MO%" with yield 0.05 becomes "MO%N0500". Other lines keep
                ' their rate, and the line's rate is then stored as the chosen concept's price.
                If porcentaje_partida <> precio_concepto Then

                    ' Añadir el concepto a la lista de porcentajes
                    If Not conceptos_porcentajes.Contains("<" & partida_concepto & ">") Then conceptos_porcentajes &= "<" & partida_concepto & ">"

                    ' Crear/añadir el concepto a la partida
                    uso = concepto.GetDataInteger("uso")
                    If uso > 1 Then
                        concepto.Restar1Aparicion()
                        If codigo_concepto.Contains("%") Then
                            codigo_concepto = codigo_concepto.Substring(0, codigo_concepto.IndexOf("%") + 1)
                        Else
                            codigo_concepto = codigo_concepto.Substring(0, codigo_concepto.IndexOf("&") + 1)
                        End If

                        codigo_concepto &= "N" & RoundDec(10000 * cantidad, 0).ToString.PadLeft(4).Replace(" ", "0")
                        If pmt.ExisteConcepto(codigo_concepto) Then
                            concepto = pmt.Concepto(codigo_concepto)
                            concepto.Sumar1Aparicion()
                            id_hijo = concepto.GetDataLong("idx")
                        Else
                            ud = concepto.GetDataUnidades
                            nombre_concepto = concepto.GetDataTextoCorto

                            ' Crear el nuevo concepto porcentual
                            id_hijo = pmt.CrearNuevoConcepto()
                            concepto = pmt.Concepto(id_hijo)
                            concepto.SetDataString("codigo", codigo_concepto)
                            concepto.SetDataInteger("uso", 1)
                            concepto.SetDataString("ud", ud)
                            concepto.SetDataString("textocorto", nombre_concepto)
                        End If
                    End If

                    ' Asignar el porcentaje
                    concepto.SetDataDecimal("precio", porcentaje_partida)

                End If

                ' Obtener el importe sobre el que se aplica el porcentaje
                If codigo_concepto.StartsWith("%") Then
                    ' The base depends on the code: a leading "%" uses the sum of all earlier
                    ' lines, a leading "&" the sum since the last "&" line; "MO%" uses only
                    ' earlier lines whose codes start with "MO", and "MO&" the same since the last
                    ' "&" line.
                    importe = RoundDec(importe_total, decDI)
                ElseIf codigo_concepto.StartsWith("&") Then
                    importe = RoundDec(importe_acumulado, decDI)
                ElseIf codigo_concepto.Contains("%") Then
                    mascara = codigo_concepto.Substring(0, codigo_concepto.IndexOf("%"))
                    importe = RoundDec(GetImporteParcial(cadena_campos, mascara, posicion), decDI)
                Else
                    mascara = codigo_concepto.Substring(0, codigo_concepto.IndexOf("&"))
                    importe = RoundDec(GetImporteAcumulado(cadena_campos, mascara, posicion), decDI)
                End If
                ' An accumulated line starts a new running total for the lines after it.
                If codigo_concepto.Contains("&") Then importe_acumulado = 0

                ' Calcular el coste parcial
                If origen_bc3 = "Presto" Or origen_bc3 = "PMT<v5" Or origen_bc3 = "PMT<v7" Then
                    ' Estos orígenes generan los parciales con dos decimales menos
                    If decDRS > 2 Then
                        importe_CI = RoundDec(cantidad_excel * importe, decDRS - 2)
                    Else
                        importe_CI = RoundDec(cantidad_excel * importe, decDRS)
                    End If
                Else
                    importe_CI = RoundDec(cantidad_excel * importe, decDRS)
                End If
                ' Example: earlier lines summing 200.00, factor 1 and rate 0.03 give a base of
                ' 200.00 and an amount of 6.00 at decDI.
                importe_partida = RoundDec(importe_CI * porcentaje_partida, decDI)
            Else
                ' Component prices are rounded before use: to decDEC when decDES equals decDEC or
                ' the component has its own decomposition in the file, otherwise to decDES.
                If decDES = decDEC Then
                    precio_concepto = RoundDec(precio_concepto, decDEC)
                ElseIf ConceptoTieneDescomposicion(codigo_concepto) Then
                    precio_concepto = RoundDec(precio_concepto, decDEC)
                Else
                    precio_concepto = RoundDec(precio_concepto, decDES)
                End If

                ' Calcular el coste parcial
                importe = cantidad
                ' Example: factor 1, yield 2.5 and price 12.00 give 2.500 at decDRS and an amount
                ' of 30.00 at decDI, which is also added to the running total used by later "&"
                ' lines.
                importe_CI = RoundDec(cantidad_excel * importe, decDRS)
                importe_partida = RoundDec(importe_CI * precio_concepto, decDI)

                ' Sumatorio de los importes para los conceptos acumulados (&)
                importe_acumulado += importe_partida

            End If

            id_descomposicion = pmt.CrearNuevaPartida(id_padre, id_hijo, posicion)
            With pmt.Partida(id_descomposicion)
                .SetDataDecimal("factor", cantidad_excel)
                ' For percentage lines cant_real holds the base amount, for other lines the yield.
                .SetDataDecimal("cant_real", importe)
                .SetDataDecimal("imp_real", importe_partida)
                .SetDataString("porcentaje", "0 %")
            End With

            importe_total += importe_partida
            posicion += 1
        Loop

        ' 5. El precio del padre debe ser la suma de todos los importes parciales
        If decDEC = decDI And decDI = decDUO Then
            ' The parent's price is the sum rounded to decDEC when DEC, DI and DUO agree;
            ' otherwise a concept listed under a chapter uses decDI with indirect costs or decDUO
            ' without, and any other concept uses decDEC.
            importe_total = RoundDec(importe_total, decDEC)
        Else
            If EsUnidadObra(cadena_padre) Then
                If costes_indirectos <> 0 Then
                    importe_total = RoundDec(importe_total, decDI)
                Else
                    importe_total = RoundDec(importe_total, decDUO)
                End If
            Else
                importe_total = RoundDec(importe_total, decDEC)
            End If
        End If

        precio_padre = concepto_padre.GetDataPrecio
        ' A mismatch is logged, and the computed sum replaces the price and marks the concept new,
        ' except when the sum is zero in files with the third origin tag, where the ~C price is
        ' kept.
        If precio_padre <> importe_total Then
            AddLogBC3("Error en registro D: no coincide con el precio del concepto: " & cadena_padre)
            If origen_bc3 = "Presto" And importe_total = 0 Then
                ' No actualizar
            Else
                concepto_padre.SetDataDecimal("precio", importe_total)
                concepto_padre.SetDataBoolean("esNuevo", True)
            End If
        End If

        If pmt.GetOtrosDatos("descripParamDLL", "") <> "" Then CloseDLL()
    End Sub

    ''' <summary>
    ''' Imports a ~M record: finds the decomposition line the measurement belongs to, adds the
    ''' record's measurement lines to it, and compares their sum with that line's quantity. The code
    ''' field is either "parent\child" or just the child; in the second case the position path is
    ''' walked from the top of the budget to find the parent. Lines of types 1 and 2 are skipped
    ''' except for the third origin tag, type 3 lines are formulas, and every partial comes from
    ''' GetCantidadMedicion.
    ''' </summary>
    Public Sub ProcesarRegistroM(ByRef campos As String)

        Dim cadena_aux As String
        Dim codigo_concepto, codigo_partida, nombre_concepto As String
        Dim cadena_campo As String
        Dim concepto, padre_concepto As clsConcepto
        Dim id_concepto, id_padre_concepto, id_hijo, id_linea As Long
        Dim posicion, posicion_nodo As Integer
        Dim formula_medicion As String
        Dim descripcion As String
        Dim lineas_medicion As String
        Dim partida_concepto As clsPartida
        Dim linea_M As clsLineaM
        Dim cmd As OleDbCommand
        Dim cantidad_partida_actualizada As Decimal
        Dim cantidad_inicial As Decimal
        Dim cantidad_partida As Decimal
        Dim cantidad_final As Decimal
        Dim p As Integer
        Dim cambio_certificacion As Boolean = False
        Dim cadena_original As String = campos

        ' 1. Obtener el código y la posición
        cadena_campo = GetCampo(campos)
        campos = GetRestoCampos(campos)
        cadena_aux = GetCampo(campos)               ' Jerarquía

        Dim tipo_linea As Integer

        ' The position path is ignored for the first origin tag or when empty, giving position 0
        ' so the line is matched by parent and child alone.
        If origen_bc3 = "PMT<v5" Or cadena_aux = "" Then
            posicion = 0
            nombre_concepto = ""
        Else
            ' The path is normalised to slash form with a trailing slash; GetLastNode gives the
            ' line's own position and GetLeftRoute the route above it. Example: "2\1\3" becomes
            ' "/2/1/3/" with position 3.
            cadena_aux = "/" & cadena_aux.Replace("\", "/").Replace(" ", "")
            If Not cadena_aux.EndsWith("/") Then cadena_aux &= "/"
            posicion = CInt(GetLastNode(cadena_aux))
            nombre_concepto = GetLeftRoute(cadena_aux)
        End If

        ' 2. Obtener el total (importar con la precisión indicada en el bc3)
        campos = GetRestoCampos(campos)
        cadena_aux = GetCampo(campos)
        If cadena_aux = "" Then AddLogBC3("Falta medicion_total: " & cadena_campo)
        ' The declared total is kept only to compare it with the sum of the lines.
        cantidad_inicial = TDec(cadena_aux)

        ' 3. Obtener las líneas de medición y la partida asociada.
        campos = GetRestoCampos(campos)
        lineas_medicion = GetCampo(campos)
        If cadena_campo.Contains("\") Then
            codigo_concepto = GetSubcampo(cadena_campo).TrimEnd.Replace(" ", "_").Replace("#", "")
            If codigo_concepto = "C030101" Then
                My.Application.DoEvents()
            End If
            ' When appending and the parent is unknown, the lines go to the concept active in the
            ' grid, unless the grid is at its root.
            If agregando_bc3 And Not pmt.ExisteConcepto(codigo_concepto) Then
                ' Si se está agregando un bc3 y no se encuentra el padre se asignan las líneas de medición al concepto activo
                If ruta_grid1 <> "/" Then
                    id_padre_concepto = CLng(GetLastNode(ruta_grid1))
                    codigo_concepto = pmt.Concepto(id_padre_concepto).GetDataCodigo
                End If
            End If
            If Not pmt.ExisteConcepto(codigo_concepto) Then
                AddLogBC3("Error en medición (no existe padre): " & codigo_concepto & vbCrLf & cadena_original)
                Exit Sub
            End If
            ' Busqueda de nuevos códigos
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = codigo_concepto Then codigo_concepto = reemplazos(p).codigo_nuevo
                Next
            End If

            padre_concepto = pmt.Concepto(codigo_concepto)
            id_padre_concepto = padre_concepto.GetDataLong("idx")
            ' A parent that is not a chapter is logged and flagged; the lines are still read but
            ' deleted again at the end.
            If Not padre_concepto.esCapitulo Then
                AddLogBC3("Error en medición (el padre no es un capítulo): " & codigo_concepto & vbCrLf & cadena_original)
                cambio_certificacion = True
            End If
            cadena_campo = GetRestoSubcampos(cadena_campo)
            codigo_partida = GetSubcampo(cadena_campo).TrimEnd.Replace(" ", "_")
            If Not pmt.ExisteConcepto(codigo_partida) Then
                AddLogBC3("Error en medición (no existe el concepto): " & codigo_partida & vbCrLf & cadena_original)
                Exit Sub
            End If

            ' Busqueda de nuevos códigos
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = codigo_partida Then codigo_partida = reemplazos(p).codigo_nuevo
                Next
            End If

            concepto = pmt.Concepto(codigo_partida)
            id_concepto = concepto.GetDataLong("idx")

            ' Without a position the first line linking this parent and child is taken; with one,
            ' the position must match as well.
            If posicion = 0 Then
                cadena_aux = "SELECT idx " _
                           & "FROM Descomposiciones " _
                           & "WHERE [padre]=" & id_padre_concepto _
                           & " AND [hijo]=" & id_concepto
            Else
                cadena_aux = "SELECT idx " _
                           & "FROM Descomposiciones " _
                           & "WHERE [padre]=" & id_padre_concepto _
                           & " AND [hijo]=" & id_concepto _
                           & " AND [posicion]=" & posicion
            End If
        Else
            codigo_partida = cadena_campo.Replace(" ", "_")
            If Not pmt.ExisteConcepto(codigo_partida) Then
                AddLogBC3("Error en medición (no existe el concepto): " & codigo_partida & vbCrLf & cadena_original)
                Exit Sub
            End If
            ' Busqueda de nuevos códigos
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = codigo_partida Then codigo_partida = reemplazos(p).codigo_nuevo
                Next
            End If

            concepto = pmt.Concepto(codigo_partida)
            id_concepto = concepto.GetDataLong("idx")

            ' Without a parent code the route is walked from the top, parent 0: each GetFirstNode
            ' position selects the child of the current parent and GetRightRoute drops that node
            ' until only "/" remains. Example: route "/2/1/" follows the second top-level line,
            ' then that chapter's first line, and the query below looks for the child at the
            ' record's position under it.
            If nombre_concepto <> "/" Then
                id_padre_concepto = 0
                Do While nombre_concepto <> "/"
                    posicion_nodo = CInt(GetFirstNode(nombre_concepto))
                    cadena_aux = "SELECT hijo " _
                               & "FROM Descomposiciones " _
                               & "WHERE [padre]=" & id_padre_concepto _
                               & " AND [posicion]=" & posicion_nodo
                    cmd = New OleDbCommand(cadena_aux, pmt.cnn)
                    id_padre_concepto = CLng(cmd.ExecuteScalar())
                    nombre_concepto = GetRightRoute(nombre_concepto)
                Loop

                If posicion = 0 Then
                    cadena_aux = "SELECT idx " _
                               & "FROM Descomposiciones " _
                               & "WHERE [padre]=" & id_padre_concepto _
                               & " AND [hijo]=" & id_concepto
                Else
                    cadena_aux = "SELECT idx " _
                               & "FROM Descomposiciones " _
                               & "WHERE [padre]=" & id_padre_concepto _
                               & " AND [hijo]=" & id_concepto _
                               & " AND [posicion]=" & posicion
                End If
            Else
                ' A single-level path searches by child alone and takes the first line found.
                cadena_aux = "SELECT idx " _
                           & "FROM Descomposiciones " _
                           & "WHERE [hijo]=" & id_concepto
            End If
        End If

        cmd = New OleDbCommand(cadena_aux, pmt.cnn)
        Dim cmd_adapter As New OleDbDataAdapter(cmd)

        Dim cmd_ds As New DataSet()
        cmd_adapter.Fill(cmd_ds, "Descomposiciones")
        Dim cmd_dv As New DataView(cmd_ds.Tables("Descomposiciones"))

        ' If no decomposition line matches, the record is dropped with a log entry.
        If cmd_dv.Count = 0 Then
            AddLogBC3("No se encontró la partida indicada en la medición de: " & codigo_partida)
            Exit Sub
        End If

        ' Only the first matching row is used.
        id_hijo = CLng(cmd_dv.Item(0)("idx"))
        partida_concepto = pmt.Partida(id_hijo)

        frmMain.AsignarPorcentajeProgreso(numero_registro)
        frmMain.txtInfo.Text = "Importando BC3: Mediciones (" & numero_registro & "/" & total_registros & ")"

        cantidad_final = 0
        posicion = 1
        formula_medicion = ""
        campos = lineas_medicion

        ' Each measurement line is six subfields: type, comment or formula, units, length, width
        ' and height.
        Do Until campos = ""
            cadena_aux = GetSubcampo(campos).Trim
            If (cadena_aux = "1" Or cadena_aux = "2") And origen_bc3 <> "Presto" Then
                ' Los tipos 1 y 2 no tienen sentido en medición
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
            Else
                ' Lines are numbered from 1 in record order; skipped type 1 and 2 lines take no
                ' number.
                id_linea = pmt.CrearNuevaLineaM(id_hijo, posicion)
                linea_M = pmt.LineaM(id_linea)

                ' Obtener el tipo
                If cadena_aux = "3" Then
                    tipo_linea = ETipoLinea.Formula
                Else
                    tipo_linea = ETipoLinea.Normal
                End If
                linea_M.SetDataInteger("tipo", tipo_linea)

                ' Comentario o fórmula
                campos = GetRestoSubcampos(campos)
                descripcion = GetSubcampo(campos).Replace("'", ".")
                If juego_caracteres = "850" Then descripcion = ANSI_850(descripcion)

                ' A formula line with an empty comment reuses the last formula seen in this
                ' record; the stored description is "=" plus the formula.
                If tipo_linea = ETipoLinea.Formula Then
                    ' Detecta si hay cambio de fórmula
                    If descripcion <> "" Then
                        formula_medicion = descripcion
                    End If
                    descripcion = "=" & formula_medicion
                End If
                ' Descriptions are cut to 100 characters.
                If descripcion.Length > 100 Then descripcion = descripcion.Substring(0, 100)
                linea_M.SetDataString("descripcion", descripcion)

                ' Unidades
                campos = GetRestoSubcampos(campos)
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    linea_M.SetDataDecimal("ud", 0)
                Else
                    ' Units are rounded to decDN and the three dimensions to decDD; empty values
                    ' store 0.
                    linea_M.SetDataDecimal("ud", RoundDec(TDec(cadena_aux), decDN))
                End If

                ' Longitud
                campos = GetRestoSubcampos(campos)
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    linea_M.SetDataDecimal("longitud", 0)
                Else
                    linea_M.SetDataDecimal("longitud", RoundDec(TDec(cadena_aux), decDD))
                End If

                ' Anchura
                campos = GetRestoSubcampos(campos)
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    linea_M.SetDataDecimal("anchura", 0)
                Else
                    linea_M.SetDataDecimal("anchura", RoundDec(TDec(cadena_aux), decDD))
                End If

                ' Altura
                campos = GetRestoSubcampos(campos)
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    linea_M.SetDataDecimal("altura", 0)
                Else
                    linea_M.SetDataDecimal("altura", RoundDec(TDec(cadena_aux), decDD))
                End If
                campos = GetRestoSubcampos(campos)

                ' Creación de la formula en Presto
                If tipo_linea = ETipoLinea.Formula And origen_bc3 = "Presto" Then
                    ' For the third origin tag, a formula that mentions none of a, b, c or d is
                    ' completed with a product of the non-zero values. Example: units 2 and length
                    ' 3 turn "=1.5" into "=1.5 * a * b".
                    If Not (descripcion.Contains("a") Or descripcion.Contains("b") Or descripcion.Contains("c") Or descripcion.Contains("d")) Then
                        If linea_M.GetDataDecimal("ud") <> 0 Then descripcion &= " * a"
                        If linea_M.GetDataDecimal("longitud") <> 0 Then descripcion &= " * b"
                        If linea_M.GetDataDecimal("anchura") <> 0 Then descripcion &= " * c"
                        If linea_M.GetDataDecimal("altura") <> 0 Then descripcion &= " * d"
                        linea_M.SetDataString("descripcion", descripcion)
                    End If
                End If

                cantidad_partida_actualizada = GetCantidadMedicion(linea_M)
                linea_M.SetDataDecimal("parcial", cantidad_partida_actualizada)
                cantidad_final += cantidad_partida_actualizada
                posicion += 1
            End If
        Loop

        ' Actualizar el valor de la partida
        If lineas_medicion <> "" Then
            cantidad_partida = partida_concepto.GetDataDecimal("cant_real")
            cantidad_final = RoundDec(cantidad_final, decDS)
            If cantidad_final <> cantidad_partida Then
                If cantidad_final = 0 Then
                    AddLogBC3("Las líneas de medición de " & codigo_partida & " suman un rendimiento nulo")
                    partida_concepto.LineasMedicion.Eliminar()
                Else
                    Dim factor As Decimal
                    Dim cantidad_total As Decimal
                    Dim importe_partida As Decimal
                    Dim importe_concepto As Decimal

                    factor = partida_concepto.GetDataDecimal("factor")
                    cantidad_total = RoundDec(factor * cantidad_final, decDS)
                    importe_concepto = concepto.GetDataPrecio
                    importe_partida = RoundDec(cantidad_total * importe_concepto, decDC)
                    AddLogBC3("No coincide la cantidad de las lineas de medicion de " & codigo_partida & " con el rendimiento de su registro ~D")
                    partida_concepto.SetDataDecimal("cant_real", cantidad_final)
                    partida_concepto.SetDataDecimal("imp_real", importe_partida)

                End If
            ElseIf cantidad_final <> cantidad_inicial Then
                AddLogBC3("No coincide la medición total de las lineas de medicion de " & codigo_partida & " con el sumatorio de las mismas")
            End If

            If cambio_certificacion Then
                AddLogBC3("Existe una medición que no corresponde.")
                partida_concepto.LineasMedicion.Eliminar()
            End If

        End If

        ' Batch write of measurement rows when the counter reaches 250; here the counter restarts
        ' at 0.
        If registros_leidos = 250 Then
            pmt.UpdateDataSet("Descomposiciones")
            pmt.UpdateDataSet("LineasMedicion")
            pmt.ClearDataSet("Descomposiciones")
            pmt.ClearDataSet("LineasMedicion")
            registros_leidos = 0
        End If
    End Sub

    ''' <summary>
    ''' Computes a measurement line's partial. For formula lines the letter a takes the units, b the
    ''' length, c the width, d the height and p a fixed value of pi, and the expression is evaluated
    ''' and rounded to decDS. Example: "=a*b" with units 2 and length 3.5 evaluates " 2 * 3.5 " to
    ''' 7. Other lines multiply their non-zero values and round to decDSP, and all four values at
    ''' zero give 0.
    ''' </summary>
    Private Function GetCantidadMedicion(ByRef linea_medicion As clsLineaM) As Decimal

        Dim cantidad_d, cantidad_a, cantidad_b, cantidad_c As Decimal
        Dim cadena_nueva, cadena_formula As String
        Dim total_medicion As Decimal
        Dim valor As Decimal
        Dim tipo_actual As Integer = linea_medicion.GetDataInteger("tipo")


        ' Obtener los valores a multiplicar
        cadena_nueva = linea_medicion.GetDataString("descripcion")
        cantidad_d = linea_medicion.GetDataDecimal("ud")
        cantidad_b = linea_medicion.GetDataDecimal("longitud")
        ' cantidad_a holds the width and cantidad_d the units; the replacements below map the
        ' letters accordingly.
        cantidad_a = linea_medicion.GetDataDecimal("anchura")
        cantidad_c = linea_medicion.GetDataDecimal("altura")

        ' Decodificar posibles fórmulas aritméticas
        If tipo_actual = ETipoLinea.Formula Then
            ' Sustituir las variables de la fórmula
            cadena_formula = cadena_nueva.Substring(1)
            cadena_formula = cadena_formula.Replace("a", " " & cantidad_d.ToString & " ")
            cadena_formula = cadena_formula.Replace("b", " " & cantidad_b.ToString & " ")
            cadena_formula = cadena_formula.Replace("c", " " & cantidad_a.ToString & " ")
            cadena_formula = cadena_formula.Replace("d", " " & cantidad_c.ToString & " ")
            cadena_formula = cadena_formula.Replace("p", " " & (3.1415926).ToString & " ")
            ' Decimal.ToString follows the current culture and may write a comma, so commas become
            ' dots before evaluation.
            cadena_formula = cadena_formula.Replace(",", ".")
            total_medicion = RoundDec(EvaluarExpresionAlgebraica(cadena_formula, ""), decDS)

        ElseIf cantidad_d = 0 And cantidad_b = 0 And cantidad_a = 0 And cantidad_c = 0 Then
            total_medicion = 0
        Else
            valor = 1
            ' Zero values are left out of the product instead of zeroing it. Example: units 2,
            ' length 3, width 0 and height 0.5 give 3.
            If cantidad_d <> 0 Then valor *= cantidad_d
            If cantidad_b <> 0 Then valor *= cantidad_b
            If cantidad_a <> 0 Then valor *= cantidad_a
            If cantidad_c <> 0 Then valor *= cantidad_c
            total_medicion = RoundDec(valor, decDSP)
        End If

        Return total_medicion
    End Function

    ''' <summary>
    ''' Sums the amounts of the decomposition lines before a percentage line whose codes start with
    ''' the given mask. It reads the original code\factor\yield triples again, takes each matching
    ''' line's factor times yield rounded to decDRS, multiplies by the concept price and rounds to
    ''' decDI. An empty factor or yield counts as 1, and an unknown matching code makes the whole
    ''' result 0. Example: mask "MO" with MO01\1\2\ priced 15.00 and MT01 gives 30.00.
    ''' </summary>
    Private Function GetImporteParcial(ByVal cadena As String, ByVal mascara As String, ByVal posicion_porcentaje As Integer) As Decimal

        Dim subcampo As String
        Dim campos As String
        Dim cadena_aux As String
        Dim importe_parcial, importe_total, imp As Decimal
        Dim cant_cap_real, imp_par, cantidad As Decimal

        importe_total = 0
        campos = cadena
        For p As Integer = 1 To posicion_porcentaje - 1
            subcampo = GetSubcampo(campos)
            campos = GetRestoSubcampos(campos)
            ' A matching line consumes three subfields in all, and a non-matching one also three
            ' through the two extra skips below.
            If TLeft(subcampo, mascara.Length) = mascara Then
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    cant_cap_real = 1
                Else
                    cant_cap_real = TDec(cadena_aux)
                End If
                campos = GetRestoSubcampos(campos)
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    imp_par = 1
                Else
                    imp_par = TDec(cadena_aux)
                End If

                If Not pmt.ExisteConcepto(subcampo) Then
                    Return 0
                End If
                imp = pmt.Concepto(subcampo).GetDataPrecio
                cantidad = RoundDec(cant_cap_real * imp_par, decDRS)
                importe_parcial = RoundDec(cantidad * imp, decDI)

                importe_total += importe_parcial
                campos = GetRestoSubcampos(campos)
            Else
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
            End If
        Next

        Return importe_total
    End Function

    ''' <summary>
    ''' Same walk and arithmetic as GetImporteParcial, except that the total restarts at 0 whenever
    ''' a code containing "&amp;" is passed, so only matching lines after the most recent
    ''' accumulated line count.
    ''' </summary>
    Private Function GetImporteAcumulado(ByVal cadena As String, ByVal mascara As String, ByVal posicion_porcentaje As Integer) As Decimal

        Dim subcampo As String
        Dim campos As String
        Dim cadena_aux As String
        Dim importe_parcial, importe_total, imp As Decimal
        Dim cant_cap_real, imp_par, cantidad As Decimal

        importe_total = 0
        campos = cadena
        For p As Integer = 1 To posicion_porcentaje - 1
            subcampo = GetSubcampo(campos)
            campos = GetRestoSubcampos(campos)
            If subcampo.Contains("&") Then importe_total = 0
            If TLeft(subcampo, mascara.Length) = mascara Then
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    cant_cap_real = 1
                Else
                    cant_cap_real = TDec(cadena_aux)
                End If
                campos = GetRestoSubcampos(campos)
                cadena_aux = GetSubcampo(campos)
                If cadena_aux = "" Then
                    imp_par = 1
                Else
                    imp_par = TDec(cadena_aux)
                End If

                If Not pmt.ExisteConcepto(subcampo) Then
                    Return 0
                End If
                imp = pmt.Concepto(subcampo).GetDataPrecio
                cantidad = RoundDec(cant_cap_real * imp_par, decDRS)
                importe_parcial = RoundDec(cantidad * imp, decDI)

                importe_total += importe_parcial
                campos = GetRestoSubcampos(campos)
            Else
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
            End If
        Next

        Return importe_total

    End Function

    ''' <summary>
    ''' Translates a text character by character through Traslate. A character for which Traslate
    ''' returns Nothing contributes nothing, because concatenating Nothing adds an empty string.
    ''' </summary>
    Public Function ANSI_850(ByVal texto As String) As String

        Dim texto_nuevo As String = ""

        For p As Integer = 0 To texto.Length - 1
            texto_nuevo &= Traslate(texto.Chars(p))
        Next
        Return texto_nuevo
    End Function

    ''' <summary>
    ''' Maps one character by its Asc code: codes below 129 pass unchanged, the listed codes give
    ''' the characters in the table, and any other code is kept and logged. Cases with no statement
    ''' return the function's default, Nothing, so ANSI_850 drops those characters.
    ''' </summary>
    Public Function Traslate(ByVal caracter As String) As String
        Select Case Asc(caracter)
            Case Is < 129 : Return caracter
            Case &H81 : Return "ü"
            Case &H82 : Return "é"
            Case &H84
            Case &H8D : Return "²"
            Case &H90 : Return "É"
            Case &H92
            Case &H9A : Return "Ü"
            Case &H9B : Return "í"
            Case &H9D : Return "Ø"
            Case &HA0 : Return "á"
            Case &HA1 : Return "í"
            Case &HA2 : Return "ó"
            Case &HA3 : Return "ú"
            Case &HA4 : Return "ñ"
            Case &HA5 : Return "Ñ"
            Case &HA6 : Return "ª"
            Case &HA7 : Return "º"
            Case &HA9
            Case &HB5 : Return "Á"
            Case &HB7
            Case &HD6 : Return "Í"
            Case &HD8
            Case &HE0 : Return "Ó"
            Case &HE2
            Case &HE9 : Return "é"
            Case &HEB
            Case &HED : Return "²"
            Case &HEF : Return "Ø"
            Case &HF1
            Case &HF3 : Return "ó"
            Case &HF5
            Case &HF8 : Return "º"
            Case &HFA : Return "/"
            Case &HFC : Return "³"
            Case &HFD : Return "³"
            Case Else
                Traslate = caracter
                My.Application.DoEvents()
                AddLogBC3("Símbolo no reconocido: " & Asc(caracter))
        End Select
    End Function

    ''' <summary>
    ''' Appends a timestamped line to the ".inf" file beside the imported file, only when
    ''' version_super_usuario or isTryUser is set; otherwise messages are discarded. Each call opens
    ''' and closes the file, so entries written before an exception remain. The callers' warning
    ''' after an import depends on this file existing.
    ''' </summary>
    Sub AddLogBC3(ByVal mensaje As String)
        If Not (version_super_usuario Or isTryUser) Then Exit Sub
        Dim fs As New FileStream(ruta_bc3 & ".inf", FileMode.Append, FileAccess.Write)
        Dim sw As New StreamWriter(fs)
        sw.WriteLine(Now & ":  " & mensaje)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Imports a BC3 file as a budget. Without a path it asks for one; it warns about files over 1
    ''' MiB, picks the target .pm7 (the loaded budget when a grid is open, otherwise a new file),
    ''' runs ImportarBC3, and for budgets handles lost items, recalculates amounts and applies the
    ''' indirect-cost coefficient read from ~K. Finally it refreshes the grid or opens the new
    ''' budget and reports the result.
    ''' </summary>
    Public Sub ImportarPresupuestoBC3(ByVal ruta_archivo As String)

        Dim nombre_presupuesto, ruta_presupuesto, ruta_pmt As String
        Dim dlg As OpenFileDialog
        If ruta_archivo = "" Then
            dlg = frmMain.ofdAbrir
            With dlg
                .Title = "Importar presupuesto BC3"
                .Filter = "Presupuestos en formato FIE-BDC (*.bc3) | *.bc3"
                .FileName = ""
                ' The last-used folder is offered only when the saved "confUltimoDir" setting is
                ' "SI".
                If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                    .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
                Else
                    .InitialDirectory = My.Application.Info.DirectoryPath & "\Presupuestos\"
                End If

                ' ====================================================================================================
                ' Cuadro de diálogo Abrir archivo
                ' ====================================================================================================
                If .ShowDialog = DialogResult.Cancel Then Exit Sub
                If .FileName = "" Then Exit Sub
                If Not ExisteArchivo(.FileName) Then
                    MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' The budget name is the file name with ".bc3" removed; the Replace is
                ' case-sensitive.
                nombre_presupuesto = .SafeFileName.Replace(".bc3", "")
                ruta_presupuesto = .FileName
            End With
        Else
            ruta_presupuesto = ruta_archivo
            nombre_presupuesto = My.Computer.FileSystem.GetFileInfo(ruta_presupuesto).Name.Replace(".bc3", "")
        End If

        ' Advertencia sobre el rendimiento
        Dim tamaño_bytes As Decimal = New FileInfo(ruta_presupuesto).Length
        ' Files over 1048576 bytes, one MiB, ask for confirmation, and cancelling ends here before
        ' any file is created.
        If CDbl(tamaño_bytes) > 1048576 Then
            If MessageBox.Show("Este proceso puede tardar minutos u horas en función del tamaño del archivo." & vbCrLf _
                                & "No es recomendable utilizar otras aplicaciones durante su ejecución. ¿Desea continuar?", "Importar BC3", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Exit Sub
        End If

        ' ====================================================================================================
        ' Establecer la ruta final (sin reemplazar archivos y evitando archivos bloqueados)
        ' ====================================================================================================
        frmMain.Cursor = Cursors.WaitCursor
        Dim i As Integer
        ' With a grid open the import goes into the budget already loaded.
        If isOpen("frmGrid1") Then
            ruta_pmt = pmt.rutaOriginal
        Else
            ' Otherwise the target sits beside the BC3 file with a .pm7 extension. Creating and
            ' deleting a ".chk" file tests whether that folder is writable; if the test file
            ' cannot be created, the application's Presupuestos folder is used.
            ruta_pmt = ruta_presupuesto.Substring(0, ruta_presupuesto.Length - 4) & ".pm7"
            Try : IO.File.Create(ruta_pmt & ".chk").Close() : Catch ex As Exception : End Try   ' write probe (Temp\fiebdc.ico is not installed)
            If Not ExisteArchivo(ruta_pmt & ".chk") Then
                ruta_pmt = My.Application.Info.DirectoryPath & "\Presupuestos\" & nombre_presupuesto & ".pm7"
            Else
                EliminarArchivo(ruta_pmt & ".chk")
            End If

            ' Existing files are never overwritten: numbered names _0, _1 and so on, built from
            ' the BC3 path, are tried until one is free.
            i = 0
            Do While ExisteArchivo(ruta_pmt)
                ruta_pmt = ruta_presupuesto.Substring(0, ruta_presupuesto.Length - 4) & "_" & i & ".pm7"
                i += 1
            Loop

            ' The budget object is created on the chosen path before the import writes into it.
            pmt = New clsPMTv8(ruta_pmt, ruta_pmt)
        End If
        frmMain.Refresh()

        ' ====================================================================================================
        ' Importación del presupuesto
        ' ====================================================================================================
        grabar_deshacer = False

        ' Undo recording (grabar_deshacer) is off and the environment disabled while the import
        ' runs.
        DesactivarEntorno()
        ImportarBC3(ruta_presupuesto)
        If Not pmt.esBasePrecios Then
            ' Items left without a place in the hierarchy are recovered or deleted, depending on
            ' the "confBC3recuperarPP" setting.
            If GetSetting("NORNEDOR", "CfgUser", "confBC3recuperarPP", "NO") = "SI" Then
                pmt.RecuperarPartidasPerdidas()
            Else
                frmMain.txtInfo.Text = " Comprobando integridad ..."
                Application.DoEvents()
                pmt.EliminarPartidasPerdidas()
            End If

            frmMain.ActivarBarraProgreso()
            frmMain.txtInfo.Text = " Actualizando importes ..." : My.Application.DoEvents()
            ' Amounts are recalculated over the whole budget and both tables written before
            ' indirect costs are added.
            pmt.ActualizarPresupuesto()
            pmt.UpdateDataSet("Conceptos")
            pmt.UpdateDataSet("Descomposiciones")
        End If

        ' ====================================================================================================
        ' Añadir costes indirectos si procede
        ' ====================================================================================================
        coeficienteCI = TDec(pmt.GetOtrosDatos("CI", "0"))
        ' The "CI" setting written by ProcesarRegistroK is read back; when non-zero,
        ' costes_indirectos holds it while AñadirCI_descomposiciones recalculates, and both the
        ' global and the setting return to 0 afterwards.
        If coeficienteCI <> 0 Then
            frmMain.txtInfo.Text = " Añadiendo costes indirectos ..."
            pmt.SetOtrosDatos("CI", coeficienteCI.ToString)
            costes_indirectos = coeficienteCI                                         ' Afecta a las partidas nuevas
            pmt.AñadirCI_descomposiciones()                                           ' Recalcula las descomposiciones
            costes_indirectos = 0
            coeficienteCI = 0
            pmt.SetOtrosDatos("CI", coeficienteCI.ToString)
        End If

        pmt.CorregirCapitulosVacios()
        frmMain.DesactivarBarraProgreso()
        ActivarEntorno()
        frmMain.Cursor = Cursors.Default
        ' An open grid is refreshed in place; otherwise the object is closed and the new budget
        ' file is opened normally.
        If isOpen("frmGrid1") Then
            frmGrid1.ActualizarVista(2, 0)
            If agregando_bc3 Then
                MessageBox.Show("El archivo se ha añadido correctamente.", "NORNEDOR")
            Else
                MessageBox.Show("La obra se ha importado correctamente." & vbCrLf & _
                                "NOTA: No es necesario crear previamente una obra vacía ya que" & vbCrLf & _
                                "ese paso lo realiza automáticamente el proceso de importación.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            pmt.Cerrar()
            AbrirPresupuesto(ruta_pmt)
        End If

        If Not agregando_bc3 Then
            ' With a log present and super-user mode on, a warning replaces the success message.
            If version_super_usuario And ExisteArchivo(ruta_presupuesto & ".inf") Then
                MessageBox.Show("¡¡¡ATENCIÓN!!! Se han detectado incoherencias en el archivo BC3", "NORNEDOR - (Versión SUPER-USUARIO)", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf costes_indirectos <> 0 Then
                MessageBox.Show("   La obra se ha importado correctamente." & vbCrLf _
                                    & "Los costes indirectos de las partidas aparecen implícitos, por lo que verá" & vbCrLf _
                                    & "una nueva columna (precio c/CI). Para añadirlos explicitamente a la" & vbCrLf _
                                    & "descomposición diríjase a la configuración del presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                MessageBox.Show("La obra se ha generado correctamente en la ruta:" & vbCrLf & ruta_pmt, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Imports a BC3 file as a price base into the application's Bases folder under a free numbered
    ''' name, with the new object set to price-base mode before ImportarBC3 runs. Afterwards the
    ''' user may make it the source base: it is then closed, compacted, reopened as db_pmt, saved in
    ''' the settings under a key that depends on version_estudiantes, and shown in the toolbar, menu
    ''' and base viewer.
    ''' </summary>
    Public Sub ImportarBaseBC3()
        Dim nombre_presupuesto, ruta_base, ruta_pmt As String
        Dim tamaño_bytes As Decimal
        Dim dlg As OpenFileDialog

        dlg = frmMain.ofdAbrir
        With dlg
            .Title = "Importar base de precios en BC3"
            .Filter = "Bases en formato FIE-BDC (*.bc3) | *.bc3"
            .FileName = ""
            .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"

            ' ====================================================================================================
            ' Cuadro de diálogo Abrir archivo
            ' ====================================================================================================
            If .ShowDialog = DialogResult.Cancel Then Exit Sub
            If .FileName = "" Then Exit Sub
            If Not ExisteArchivo(.FileName) Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ruta_base = .FileName
        End With

        ' Advertencia sobre el rendimiento
        tamaño_bytes = New FileInfo(ruta_base).Length
        ' Files over 1048576 bytes, one MiB, ask for confirmation, and cancelling ends here before
        ' any file is created.
        If CDbl(tamaño_bytes) > 1048576 Then
            If MessageBox.Show("Este proceso puede tardar varios minutos según el tamaño del archivo." & vbCrLf _
                                & "Se recomienda no utilizar otras aplicaciones durante su ejecución." & vbCrLf _
                                & "¿Desea continuar?", "Importar BC3", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then Exit Sub
        End If

        ' ====================================================================================================
        ' Establecer la ruta final (sin reemplazar archivos y evitando archivos bloqueados)
        ' ====================================================================================================
        frmMain.Cursor = Cursors.WaitCursor
        nombre_presupuesto = My.Computer.FileSystem.GetFileInfo(ruta_base).Name.Replace(".bc3", "")

        Dim i As Integer
        If isOpen("frmGrid1") Then
            ruta_pmt = pmt.rutaOriginal
        Else
            ruta_pmt = My.Application.Info.DirectoryPath & "\Bases\" & nombre_presupuesto & ".pm7"
            i = 0
            Do While ExisteArchivo(ruta_pmt)
                ruta_pmt = My.Application.Info.DirectoryPath & "\Bases\" & nombre_presupuesto & "_" & i & ".pm7"
                i += 1
            Loop
        End If

        pmt = New clsPMTv8(ruta_pmt, ruta_pmt)                        ' Se limpia la variable pmt anterior y se crea una nueva
        pmt.SetBasePrecios(True)
        frmMain.Refresh()

        ' ====================================================================================================
        ' Importación de la base
        ' ====================================================================================================
        grabar_deshacer = False
        DesactivarEntorno()
        ImportarBC3(ruta_base)

        ActivarEntorno()
        frmMain.Cursor = Cursors.Default
        If version_super_usuario And ExisteArchivo(ruta_base & ".inf") Then
            MessageBox.Show("¡¡¡ATENCIÓN!!! Se han detectado incoherencias en el archivo BC3", "NORNEDOR - (Versión SUPER-USUARIO)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        If MessageBox.Show("La base se ha insertado correctamente en " & vbCrLf & pmt.rutaOriginal & vbCrLf & "¿Desea configurarla como nueva base de precios fuente?", "NORNEDOR", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
        pmt.Cerrar()
        ' The base is compacted while closed, then opened again as the source base.
        CompactarPMT(ruta_pmt)
        db_pmt = New clsPMTv8(ruta_pmt, ruta_pmt)
        If version_estudiantes Then
            SaveSetting("NORNEDOR", "CfgUser", "RBFv7Demo", ruta_pmt)
        Else
            SaveSetting("NORNEDOR", "CfgUser", "RBFv7", ruta_pmt)
        End If
        frmMain.tsbBase.Visible = False
        frmMain.tsbBase2.Visible = True
        frmMain.tsbBase2.Text = db_pmt.titulo
        frmMain.tsbBase2.ToolTipText = "Visualizar la base " & frmMain.tsbBase2.Text
        frmMain.mnuBase3.Text = db_pmt.titulo

        ' The base tree is reloaded only if it had already been loaded.
        If arbol_precios_cargado Then frmViewBase.CargarBasePrecios()
        frmViewBase.Show()
    End Sub

    ''' <summary>
    ''' Attaches graphic files from a ~G record to an existing concept. Every subfield of every
    ''' remaining field is a file name; each is resolved inside the BC3 file's folder through
    ''' RutaEnCarpeta and attached only when the file exists there. A missing concept is skipped
    ''' silently when it is the root, which has no concept row, and logged otherwise.
    ''' </summary>
    Public Sub ProcesarRegistroG(ByRef campos As String)

        ' ====================================================================================================================================================== '
        ' Se utiliza para añadir los documentos gráficos                                                                                                         '
        ' ====================================================================================================================================================== '

        Dim cadena_campo As String
        Dim concepto_bc3 As clsConcepto
        Dim campo_adj As String
        Dim adjunto, ruta_adj As String
        Dim p As Integer

        frmMain.AsignarPorcentajeProgreso(numero_registro)
        frmMain.txtInfo.Text = "Importando BC3: Documentos gráficos (" & numero_registro & "/" & total_registros & ")"
        cadena_campo = GetCampo(campos).Replace("#", "").TrimEnd.Replace(" ", "_")
        If Not pmt.ExisteConcepto(cadena_campo) Then
            If cadena_campo = codigo_raiz Then Exit Sub

            AddLogBC3("Error en registro G (no existe concepto): " & cadena_campo)
            Exit Sub
        Else

            ' Busqueda de nuevos códigos
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = cadena_campo Then cadena_campo = reemplazos(p).codigo_nuevo
                Next
            End If

            concepto_bc3 = pmt.Concepto(cadena_campo)
            campos = GetRestoCampos(campos)
            campo_adj = GetCampo(campos)
            Do Until campo_adj = ""
                Do Until campo_adj = ""
                    adjunto = GetSubcampo(campo_adj)
                    ruta_adj = RutaEnCarpeta(My.Computer.FileSystem.GetFileInfo(ruta_bc3).DirectoryName, adjunto)
                    If ruta_adj IsNot Nothing AndAlso ExisteArchivo(ruta_adj) Then
                        concepto_bc3.AñadirArchivoAdjunto(0, ruta_adj, 0, "", "")           ' El almacenamiento del documento lo realiza internamente la función
                    End If
                    campo_adj = GetRestoSubcampos(campo_adj)
                Loop
                campos = GetRestoCampos(campos)
                campo_adj = GetCampo(campos)
            Loop

            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")

        End If
    End Sub

    ''' <summary>
    ''' Attaches files from a ~F record. The second field holds type\name\description triples; only
    ''' the name is used, resolved inside the BC3 file's folder and attached when the file exists.
    ''' Unknown concepts are logged and skipped.
    ''' </summary>
    Public Sub ProcesarRegistroF(ByRef campos As String)

        ' ====================================================================================================================================================== '
        ' Se utiliza para añadir los documentos y archivos adjuntos                                                                                              '
        ' ====================================================================================================================================================== '

        Dim cadena_campo As String
        Dim adjuntos As String
        Dim concepto_bc3 As clsConcepto
        Dim nombre_fichero As String
        Dim ruta_fichero As String
        Dim anotaciones_subcampos As String
        Dim reservada As String
        Dim p As Integer

        frmMain.AsignarPorcentajeProgreso(numero_registro)
        frmMain.txtInfo.Text = "Importando BC3: Archivos adjuntos (" & numero_registro & "/" & total_registros & ")"
        cadena_campo = GetCampo(campos).Replace("#", "").TrimEnd.Replace(" ", "_")
        If Not pmt.ExisteConcepto(cadena_campo) Then
            AddLogBC3("Error en registro F (no existe concepto): " & cadena_campo)
            Exit Sub
        Else

            ' Busqueda de nuevos códigos
            If Not reemplazos Is Nothing Then
                For p = 0 To reemplazos.Length - 1
                    If reemplazos(p).codigo_original = cadena_campo Then cadena_campo = reemplazos(p).codigo_nuevo
                Next
            End If

            concepto_bc3 = pmt.Concepto(cadena_campo)
            campos = GetRestoCampos(campos)
            adjuntos = GetCampo(campos)
            Do Until adjuntos = ""
                reservada = GetSubcampo(adjuntos)
                adjuntos = GetRestoSubcampos(adjuntos)
                nombre_fichero = GetSubcampo(adjuntos)
                adjuntos = GetRestoSubcampos(adjuntos)
                anotaciones_subcampos = GetSubcampo(adjuntos)
                ruta_fichero = RutaEnCarpeta(My.Computer.FileSystem.GetFileInfo(ruta_bc3).DirectoryName, nombre_fichero)
                If ruta_fichero IsNot Nothing AndAlso ExisteArchivo(ruta_fichero) Then
                    concepto_bc3.AñadirArchivoAdjunto(0, ruta_fichero, 0, "", "")           ' El almacenamiento del documento lo realiza internamente la función
                End If
                adjuntos = GetRestoSubcampos(adjuntos)
            Loop
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")
        End If
    End Sub

    ''' <summary>
    ''' Returns the full path of a name resolved against a folder, or Nothing when the result is not
    ''' strictly inside that folder or the path cannot be built. The base gets a trailing separator
    ''' so a sibling folder whose name merely starts with the same letters does not pass the prefix
    ''' test. Examples: "planos\a.pdf" resolves to that file inside the folder, while "..\a.pdf", an
    ''' absolute path elsewhere or an empty name gives Nothing.
    ''' </summary>
    Private Function RutaEnCarpeta(ByVal carpeta As String, ByVal nombre As String) As String
        Try
            Dim base As String = Path.GetFullPath(carpeta).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim ruta As String = Path.GetFullPath(Path.Combine(base, nombre))
            If ruta.StartsWith(base, StringComparison.OrdinalIgnoreCase) AndAlso ruta.Length > base.Length Then Return ruta
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Extracts the year from the version field: the text before the first backslash, then the part
    ''' after the last slash. Example: "FIEBDC-3/2007" gives 2007 and "FIEBDC-3/98" gives 1998,
    ''' since two-digit years get 1900 added. Nothing or a non-numeric part gives 0, which
    ''' ProcesarRegistroK treats as an older version.
    ''' </summary>
    Private Function AnioVersionBC3(ByVal version As String) As Integer
        If version Is Nothing Then Return 0
        Dim texto As String = version
        If texto.Contains("\") Then texto = texto.Substring(0, texto.IndexOf("\"))
        texto = texto.Substring(texto.LastIndexOf("/") + 1).Trim
        Dim anio As Integer
        If Not Integer.TryParse(texto, anio) Then Return 0
        If anio < 100 Then anio += 1900
        Return anio
    End Function

    ''' <summary>
    ''' Reports whether any chapter's ~D record lists the code as a child. It rescans the whole file
    ''' with the same buffering as LeerRegistros, passing each ~D record to
    ''' ContieneCodigoRegistroCapituloD and stopping at the first match. It opens its own read
    ''' stream, which the default sharing of FileStream allows while a pass already has the file
    ''' open for reading. Each call reads the file again, so calls made for every record grow costly
    ''' on large files.
    ''' </summary>
    Private Function EsUnidadObra(ByVal codigo As String) As Boolean

        ' Comprobar si un concepto es una unidad de obra, es decir, si aparece
        ' en la descomposición de un capítulo (registros ~D)

        Dim tipo_registro As String = "D"
        Dim fs As New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs, Encoding.GetEncoding(1252))
        ' numero_linea is shared with the running pass and is reset here; nueva_linea is shared as
        ' well.
        numero_linea = 0
        Dim cadena As String = "~" & tipo_registro
        Dim cadena_aux, cadena_nueva As String

        cadena_aux = sr.ReadLine
        numero_linea += 1

        While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
            cadena_aux = sr.ReadLine
            numero_linea += 1
        End While

        If cadena_aux.Contains(cadena) Then
            cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)

            Do
                While Not cadena_aux.Contains("~") And Not sr.EndOfStream
                    nueva_linea = sr.ReadLine
                    numero_linea += 1

                    If nueva_linea.TrimStart.StartsWith("~") Then
                        cadena_aux &= nueva_linea
                    Else
                        cadena_aux &= vbCrLf & nueva_linea
                    End If
                End While

                If cadena_aux.Contains(cadena) Then
                    cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                    If ContieneCodigoRegistroCapituloD(codigo, cadena_nueva) Then
                        sr.Close()
                        fs.Close()
                        Return True
                    End If
                    cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)
                Else
                    If cadena_aux.Contains("~") Then
                        cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                        If ContieneCodigoRegistroCapituloD(codigo, cadena_nueva) Then
                            sr.Close()
                            fs.Close()
                            Return True
                        End If

                        If Not sr.EndOfStream Then
                            cadena_aux = sr.ReadLine
                            numero_linea += 1

                            While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
                                cadena_aux = sr.ReadLine
                                numero_linea += 1
                            End While

                            If cadena_aux.Contains(cadena) Then cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1) Else cadena_aux = ""
                        Else
                            cadena_aux = ""
                        End If
                    Else
                        cadena_nueva = cadena_aux
                        If ContieneCodigoRegistroCapituloD(codigo, cadena_nueva) Then
                            sr.Close()
                            fs.Close()
                            Return True
                        End If
                        cadena_aux = ""
                    End If
                End If
                My.Application.DoEvents()
            Loop Until cadena_aux = ""
        End If

        sr.Close()
        fs.Close()

        Return False
    End Function

    ''' <summary>
    ''' True when a chapter's ~D record lists the code as a child. Only parents with a single "#"
    ''' count, so the root ("##") and unmarked parents return false. Children are compared after
    ''' removing "#", trimming and turning spaces into underscores, stepping three subfields per
    ''' child.
    ''' </summary>
    Private Function ContieneCodigoRegistroCapituloD(ByVal codigo As String, ByVal registro As String) As Boolean

        Dim campos As String = Replace(registro.Substring(registro.IndexOf("|") + 1), "'", ".")
        Dim valor As String
        Dim cadena_campo As String = GetCampo(campos)

        If cadena_campo.Contains("##") Or Not cadena_campo.Contains("#") Then Return False

        cadena_campo = cadena_campo.Replace("#", "").TrimEnd.Replace(" ", "_")

        campos = GetRestoCampos(campos)
        campos = GetCampo(campos)
        Do While campos.Length > 0
            valor = GetSubcampo(campos).Replace("#", "").TrimEnd.Replace(" ", "_")
            If valor = codigo Then Return True
            campos = GetRestoSubcampos(campos)
            campos = GetRestoSubcampos(campos)
            campos = GetRestoSubcampos(campos)
        Loop

        Return False
    End Function

    ''' <summary>
    ''' Reports whether any ~D record has the code as its parent, using the same full-file rescan as
    ''' EsUnidadObra but testing the parent field through ContieneCodigoPadreRegistroD; root and
    ''' chapter records count too.
    ''' </summary>
    Private Function ConceptoTieneDescomposicion(ByVal codigo As String) As Boolean

        ' Devuelve si un concepto tiene descomposición o no.
        ' Este proceso sirve para saber como se debe calcular el importe de cada partida

        Dim tipo_registro As String = "D"
        Dim fs As New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs, Encoding.GetEncoding(1252))
        numero_linea = 0
        Dim cadena As String = "~" & tipo_registro
        Dim cadena_aux, cadena_nueva As String

        cadena_aux = sr.ReadLine
        numero_linea += 1

        While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
            cadena_aux = sr.ReadLine
            numero_linea += 1
        End While

        If cadena_aux.Contains(cadena) Then
            cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)

            Do
                While Not cadena_aux.Contains("~") And Not sr.EndOfStream
                    nueva_linea = sr.ReadLine
                    numero_linea += 1

                    If nueva_linea.TrimStart.StartsWith("~") Then
                        cadena_aux &= nueva_linea
                    Else
                        cadena_aux &= vbCrLf & nueva_linea
                    End If
                End While

                If cadena_aux.Contains(cadena) Then
                    cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                    If ContieneCodigoPadreRegistroD(codigo, cadena_nueva) Then
                        sr.Close()
                        fs.Close()
                        Return True
                    End If
                    cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)
                Else
                    If cadena_aux.Contains("~") Then
                        cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                        If ContieneCodigoPadreRegistroD(codigo, cadena_nueva) Then
                            sr.Close()
                            fs.Close()
                            Return True
                        End If

                        If Not sr.EndOfStream Then
                            cadena_aux = sr.ReadLine
                            numero_linea += 1

                            While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
                                cadena_aux = sr.ReadLine
                                numero_linea += 1
                            End While

                            If cadena_aux.Contains(cadena) Then cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1) Else cadena_aux = ""
                        Else
                            cadena_aux = ""
                        End If
                    Else
                        cadena_nueva = cadena_aux
                        If ContieneCodigoPadreRegistroD(codigo, cadena_nueva) Then
                            sr.Close()
                            fs.Close()
                            Return True
                        End If
                        cadena_aux = ""
                    End If
                End If
                My.Application.DoEvents()
            Loop Until cadena_aux = ""
        End If

        sr.Close()
        fs.Close()

        Return False
    End Function

    ''' <summary>
    ''' Compares the cleaned parent code of one ~D record with the given code.
    ''' </summary>
    Private Function ContieneCodigoPadreRegistroD(ByVal codigo As String, ByVal registro As String) As Boolean

        Dim campos As String = Replace(registro.Substring(registro.IndexOf("|") + 1), "'", ".")
        Dim valor As String

        valor = GetCampo(campos)
        valor = valor.Replace("#", "").TrimEnd.Replace(" ", "_")
        If codigo = valor Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Handles ~L records. An empty code marks the header, whose code\title pairs fill the section
    ''' tables. Any other record writes a text file for its concept under the attachments folder,
    ''' one section per pair, with the matching title line before each section's text, and attaches
    ''' it as a specifications document. Records for unknown concepts are ignored without a log
    ''' entry.
    ''' </summary>
    Public Sub ProcesarRegistroL(ByRef campos As String)

        ' ====================================================================================================================================================== '
        ' Se utiliza para leer los registros ~L (se implementa el de tipo de pliegos)                                                                            '
        ' ====================================================================================================================================================== '

        Dim cadena_campo As String

        ' 1. Obtener el código
        cadena_campo = GetCampo(campos).Replace("#", "").TrimEnd.Replace(" ", "_")

        Dim concepto_bc3 As clsConcepto
        Dim nombre_fichero As String, cadena_regimen_economico As String
        Dim codigo_seccion, titulo_seccion, texto_seccion As String

        If cadena_campo = "" Then                                                                                       ' Registro de cabecera
            Dim index As Integer = 0
            cadena_regimen_economico = GetRestoCampos(campos)
            ' The header loop stops when only "|" is left after the pairs.
            Do Until cadena_regimen_economico = "|"
                codigo_seccion = GetSubcampo(cadena_regimen_economico)
                cadena_regimen_economico = GetRestoSubcampos(cadena_regimen_economico)
                titulo_seccion = GetSubcampo(cadena_regimen_economico)
                cadena_regimen_economico = GetRestoSubcampos(cadena_regimen_economico)
                ReDim Preserve codigos_secciones(index)
                ReDim Preserve titulos_secciones(index)
                codigos_secciones(index) = codigo_seccion
                titulos_secciones(index) = titulo_seccion
                index += 1
            Loop
        Else                                                                                                            ' Registro de pliegos
            If pmt.ExisteConcepto(cadena_campo) Then
                Dim p As Integer
                If Not reemplazos Is Nothing Then
                    For p = 0 To reemplazos.Length - 1
                        If reemplazos(p).codigo_original = cadena_campo Then cadena_campo = reemplazos(p).codigo_nuevo
                    Next
                End If

                concepto_bc3 = pmt.Concepto(cadena_campo)
                Dim id_ As String = concepto_bc3.GetDataLong("idx")
                Dim fs As FileStream = Nothing

                ' The file is named after the code plus ".pliego.txt" inside a folder named after
                ' the concept index, which is created first.
                nombre_fichero = pmt.rutaAdjuntos & "\" & id_ & "\" & cadena_campo & ".pliego.txt"
                CrearCarpeta(pmt.rutaAdjuntos & "\" & id_)
                Try
                    ' Creating and then reopening the file empties any earlier version before
                    ' writing in Windows-1252.
                    fs = New FileStream(nombre_fichero, FileMode.Create, FileAccess.Write)
                    fs.Close()
                    fs = New FileStream(nombre_fichero, FileMode.Open, FileAccess.Write)
                    Dim sw As New StreamWriter(fs, Encoding.GetEncoding(1252))
                    cadena_regimen_economico = GetRestoCampos(campos)
                    Do Until cadena_regimen_economico = ""
                        Dim titulo_actual As String = GetSubcampo(cadena_regimen_economico)
                        If titulos_secciones IsNot Nothing Then
                            ' A section starts with its title line when its code appears in the
                            ' header; texts are written without a trailing line break.
                            For i As Integer = 0 To titulos_secciones.Length - 1
                                If titulo_actual = codigos_secciones(i) Then
                                    sw.WriteLine(titulos_secciones(i))
                                    Exit For
                                End If
                            Next
                        End If
                        cadena_regimen_economico = GetRestoSubcampos(cadena_regimen_economico)
                        texto_seccion = GetSubcampo(cadena_regimen_economico)
                        sw.Write(texto_seccion)
                    Loop
                    sw.Close()
                    fs.Close()
                    concepto_bc3.AñadirArchivoAdjunto(CLng(id_), nombre_fichero, BC3_Ficheros_Adjuntos.AdPliegosCondiciones, "", "")
                Catch ex As Exception
                    ' Errors are logged and the import continues; the Finally closes the stream
                    ' again, which has no effect once it is closed.
                    AddLogBC3("Error en registro L (" & cadena_campo & "): " & ex.Message)
                Finally
                    If fs IsNot Nothing Then fs.Close()
                End Try
            End If
        End If

        ' Runs for header records too.
        pmt.UpdateDataSet("Conceptos")
        pmt.ClearDataSet("Conceptos")
    End Sub

    ''' <summary>
    ''' Finds the largest number of decimals actually used for one setting when ~K gives a value
    ''' below -4. The setting chooses the record type scanned (~M for DN and DD, ~D for DS, DR, DRS,
    ''' DRC and DFS, ~C for DUO, DES, DC and DI) and a floor of 2, or 3 for the yield and factor
    ''' settings. It rescans every record of that type and keeps the maximum of the floor and
    ''' TotalDecimalesRegistro. Example: values reporting 3 and 1 give 3; if none beats the floor,
    ''' the floor is returned.
    ''' </summary>
    Private Function MaximoDecimales(ByVal campo As String) As Integer

        Dim tipo_registro As String = "K"
        Dim fs As New FileStream(ruta_bc3, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs, Encoding.GetEncoding(1252))
        ' This runs inside the ~K pass, so resetting numero_registro and registros_leidos here
        ' overwrites that pass's counters.
        numero_linea = 0
        numero_registro = 0
        registros_leidos = 1
        Dim nuevos_decimales As Integer
        ' Setting names outside these lists keep the ~K type and a floor of 0, and
        ' TotalDecimalesRegistro returns 0 for them.
        If campo = "DN" Or campo = "DD" Then
            tipo_registro = "M"
            nuevos_decimales = 2
        End If
        If campo = "DS" Then
            tipo_registro = "D"
            nuevos_decimales = 2
        End If
        If campo = "DR" Or campo = "DRS" Or campo = "DRC" Or campo = "DFS" Then
            tipo_registro = "D"
            nuevos_decimales = 3
        End If
        If campo = "DUO" Or campo = "DES" Or campo = "DC" Or campo = "DI" Then
            tipo_registro = "C"
            nuevos_decimales = 2
        End If

        Dim cadena As String = "~" & tipo_registro
        Dim cadena_aux, cadena_nueva As String

        cadena_aux = sr.ReadLine
        numero_linea += 1

        While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
            cadena_aux = sr.ReadLine
            numero_linea += 1
        End While

        If cadena_aux.Contains(cadena) Then
            cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)

            Do
                If cadena_aux.Contains(ChrW(0)) Then
                    cadena_aux = cadena_aux.Substring(0, cadena_aux.IndexOf(ChrW(0)))
                End If
                While Not cadena_aux.Contains("~") And Not sr.EndOfStream
                    nueva_linea = sr.ReadLine
                    numero_linea += 1

                    If nueva_linea.TrimStart.StartsWith("~") Then
                        cadena_aux &= nueva_linea
                    Else
                        cadena_aux &= vbCrLf & nueva_linea
                    End If
                End While

                If cadena_aux.Contains(cadena) Then
                    cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                    nuevos_decimales = Math.Max(nuevos_decimales, TotalDecimalesRegistro(campo, cadena_nueva))
                    cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1)
                Else
                    If cadena_aux.Contains("~") Then
                        cadena_nueva = cadena_aux.Substring(0, cadena_aux.IndexOf("~"))
                        nuevos_decimales = Math.Max(nuevos_decimales, TotalDecimalesRegistro(campo, cadena_nueva))
                        If Not sr.EndOfStream Then
                            cadena_aux = sr.ReadLine
                            numero_linea += 1

                            While Not cadena_aux.Contains(cadena) And Not sr.EndOfStream
                                cadena_aux = sr.ReadLine
                                numero_linea += 1
                            End While

                            If cadena_aux.Contains(cadena) Then cadena_aux = cadena_aux.Substring(cadena_aux.IndexOf(cadena) + 1) Else cadena_aux = ""
                        Else
                            cadena_aux = ""
                        End If
                    Else
                        cadena_nueva = cadena_aux
                        nuevos_decimales = Math.Max(nuevos_decimales, TotalDecimalesRegistro(campo, cadena_nueva))
                        cadena_aux = ""
                    End If
                End If
                My.Application.DoEvents()
            Loop Until cadena_aux = ""
        End If

        sr.Close()
        fs.Close()
        Return nuevos_decimales
    End Function

    ''' <summary>
    ''' Strips the type letter and separator as NuevoRegistro does and sends the record to the
    ''' reader for its record type; names outside the lists give 0.
    ''' </summary>
    Private Function TotalDecimalesRegistro(ByVal campo As String, ByVal registro As String) As Integer

        Dim campos As String = Replace(registro.Substring(registro.IndexOf("|") + 1), "'", ".")

        Select Case campo
            Case "DN", "DD" : Return TotalDecimalesRegistroM(campo, campos)
            Case "DS", "DR", "DRS", "DRC", "DFS" : Return TotalDecimalesRegistroD(campo, campos)
            Case "DC", "DUO", "DES", "DI", "DIC" : Return TotalDecimalesRegistroC(campo, campos)
        End Select

        Return 0
    End Function

    ''' <summary>
    ''' Walks the measurement lines of one ~M record the way ProcesarRegistroM does, skipping types
    ''' 1 and 2 except for the third origin tag, and keeps the largest NumDec of the units for DN,
    ''' or of length, width and height for DD.
    ''' </summary>
    Private Function TotalDecimalesRegistroM(ByVal campo As String, ByRef campos As String) As Integer

        Dim num_posicion_medicion As Integer
        Dim decimales As Integer = 0
        Dim cadena_campo, cadena_subcampo, lineas_medicion As String

        ' 1. Código
        cadena_campo = GetCampo(campos)

        ' 2. Posición
        campos = GetRestoCampos(campos)
        cadena_subcampo = GetCampo(campos)

        ' 3. Medición total
        campos = GetRestoCampos(campos)
        cadena_subcampo = GetCampo(campos)

        ' 4. Líneas de medición
        campos = GetRestoCampos(campos)
        lineas_medicion = GetCampo(campos)

        campos = lineas_medicion
        Do While campos.Length > 0
            cadena_subcampo = GetSubcampo(campos).Trim
            If (cadena_subcampo = "1" Or cadena_subcampo = "2") And origen_bc3 <> "Presto" Then
                ' Los tipos 1 y 2 no tienen sentido en medición
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
                campos = GetRestoSubcampos(campos)
            Else
                campos = GetRestoSubcampos(campos)                            ' eliminar el tipo
                Dim formula_medicion As String = GetSubcampo(campos).Replace("'", ".")
                campos = GetRestoSubcampos(campos)                            ' eliminar la fórmula
                cadena_subcampo = GetSubcampo(campos)                         ' ud
                If campo = "DN" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)                            ' Eliminar ud
                cadena_subcampo = GetSubcampo(campos)                         ' longitud
                If campo = "DD" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)                            ' Eliminar longitud
                cadena_subcampo = GetSubcampo(campos)                         ' anchura
                If campo = "DD" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)                            ' Eliminar anchura
                cadena_subcampo = GetSubcampo(campos)                         ' altura
                If campo = "DD" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))
                campos = GetRestoSubcampos(campos)                            ' Eliminar altura
                num_posicion_medicion += 1
            End If
        Loop

        Return decimales
    End Function

    ''' <summary>
    ''' Walks the triples of one ~D record: in each step the first subfield read is the factor,
    ''' counted for DFS, and the second is the quantity. For parents marked with "#" the quantity
    ''' counts for DS; for other parents it counts for DRS and DR.
    ''' </summary>
    Private Function TotalDecimalesRegistroD(ByVal campo As String, ByRef campos As String) As Integer

        Dim decimales As Integer = 0
        Dim cadena_campo, cadena_subcampo As String

        ' 1. Código del concepto (no se comprueba si existe)
        If GetCampo(campos).Contains("##") Then
            cadena_campo = ""
        Else
            cadena_campo = GetCampo(campos).Replace("#", "").TrimEnd.Replace(" ", "_")
        End If
        ' Only the raw first field is kept, so the "#" test below sees the marks as written; a
        ' "##" root also passes it.
        cadena_campo = GetCampo(campos)

        ' 2. Descomposición
        campos = GetRestoCampos(campos)
        campos = GetCampo(campos)

        If cadena_campo.Contains("#") Then
            Do While campos.Length > 0
                campos = GetRestoSubcampos(campos)
                cadena_subcampo = GetSubcampo(campos)
                If campo = "DFS" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)                            ' Eliminar el factor
                cadena_subcampo = GetSubcampo(campos)
                If campo = "DS" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)
            Loop
        Else
            Do While campos.Length > 0
                campos = GetRestoSubcampos(campos)
                cadena_subcampo = GetSubcampo(campos)
                If campo = "DFS" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)                            ' Eliminar el factor
                cadena_subcampo = GetSubcampo(campos)
                If campo = "DRS" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))
                If campo = "DR" Then decimales = Math.Max(decimales, NumDec(TDec(cadena_subcampo)))

                campos = GetRestoSubcampos(campos)
            Loop
        End If
        Return decimales
    End Function

    ''' <summary>
    ''' Reads one ~C record's price, works out which decimals setting ProcesarRegistroC would round
    ''' it with, and counts its decimals only when that setting is the one asked for. It sets
    ''' codigo_raiz, texto_raiz and importe_presupuesto when it meets the root, before the ~C pass
    ''' does the same. The choice uses the dec* values already assigned from the part of ~K read so
    ''' far, and may rescan the file through ConceptoTieneDescomposicion and EsUnidadObra.
    ''' </summary>
    Private Function TotalDecimalesRegistroC(ByVal campo As String, ByRef campos As String) As Integer

        Dim decimales As Integer = 0
        Dim codigo_precio_actual As String
        Dim es_capitulo As Boolean
        Dim importe_partida As Decimal
        Dim cadena_codigo, campo_ud, campo_resumen, campo_precio, coef, campo_tipo As String

        ' 1. Código.
        cadena_codigo = GetCampo(campos)

        ' 2. Unidad de medida.
        campos = GetRestoCampos(campos)
        campo_ud = GetCampo(campos)

        ' 3. Resumen.
        campos = GetRestoCampos(campos)
        campo_resumen = GetCampo(campos).Replace("'", ".")
        If juego_caracteres = "850" Then campo_resumen = ANSI_850(campo_resumen)

        ' 4. Precio (sin costes indirectos).
        campos = GetRestoCampos(campos)
        campo_precio = GetCampo(campos)
        If campo_precio = "" Then
            importe_partida = 0
        Else
            importe_partida = TDec(GetSubcampo(campo_precio).Replace(".", simbolo_decimal))
        End If

        ' 5. Coeficiente de mediciones auxiliares
        campos = GetRestoCampos(campos)
        coef = GetSubcampo(GetCampo(campos))

        ' 6. Tipo de recurso
        campos = GetRestoCampos(campos)
        campo_tipo = GetCampo(campos)

        ' =============================================================
        ' Tratamiento del código del concepto
        codigo_precio_actual = GetSubcampo(cadena_codigo).TrimEnd.Replace(" ", "_")

        If codigo_precio_actual.Contains("##") Then
            codigo_raiz = codigo_precio_actual.Replace("#", "")                 ' Guardar el código
            texto_raiz = campo_resumen                                          ' Guardar el resumen
            importe_presupuesto = RoundDec(importe_partida, decDC)
            If campo = "DC" Then decimales = Math.Max(decimales, NumDec(importe_partida))   ' Recuperación de los decimales
            Return decimales
        Else
            es_capitulo = codigo_precio_actual.Contains("#")
            codigo_precio_actual = codigo_precio_actual.Replace("#", "")

            ' Asignar los datos del precio propiamente dicho
            If codigo_precio_actual.Contains("%") Or codigo_precio_actual.Contains("&") Then
                ' Los importes de los rendimientos porcentuales y acumulados (DI)
                If campo = "DI" Then decimales = Math.Max(decimales, NumDec(importe_partida))       ' Recuperación de los decimales
                ' Decimals were counted on the value as written, before this division by 100.
                importe_partida = RoundDec(importe_partida / 100, decDI)
            ElseIf es_capitulo Then
                If campo = "DC" Then decimales = Math.Max(decimales, NumDec(importe_partida))       ' Recuperación de los decimales
                importe_partida = RoundDec(importe_partida, decDC)
            ElseIf decDUO = decDES And decDUO = decDEC And decDUO = decDI Then
                If campo = "DUO" Then decimales = Math.Max(decimales, NumDec(importe_partida))      ' Recuperación de los decimales
                importe_partida = RoundDec(importe_partida, decDUO)
            ElseIf ConceptoTieneDescomposicion(codigo_precio_actual) Then
                If EsUnidadObra(codigo_precio_actual) Then
                    If campo = "DI" Then decimales = Math.Max(decimales, NumDec(importe_partida))   ' Recuperación de los decimales
                    importe_partida = RoundDec(importe_partida, decDI)
                Else
                    If campo = "DEC" Then decimales = Math.Max(decimales, NumDec(importe_partida)) ' Recuperación de los decimales
                    importe_partida = RoundDec(importe_partida, decDEC)
                End If
            Else
                If campo = "DES" Then decimales = Math.Max(decimales, NumDec(importe_partida))  ' Recuperación de los decimales
                importe_partida = RoundDec(importe_partida, decDES)
            End If

            Return decimales
        End If
    End Function

End Module
