' Builds a folder tree under the project directory that mirrors the concept hierarchy below
' pmt.Concepto(0), and copies each leaf concept's attached files into it. The walk goes from the
' root's children (chapter folders) down through up to four more nested levels. At each level,
' whether a concept has subchapters decides if the next level gets its own folders or is treated
' as leaves. Depending on the branch, a leaf's attachments are read either from the Adjuntos table
' through OleDb or by listing the files in its folder under pmt.rutaAdjuntos. Concepts with
' missing attachments are gathered into one message shown at the end, and a leaf with more than
' three attachments usually gets its own subfolder instead of sharing its parent's.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.IO
Imports System.Data.OleDb

Partial Module modWeb

#Region "Creaciones de estructura de carpetas y ficheros"
    ' Creaciones de estructura de carpetas y ficheros 

    Public Sub CrearIndices_CTE()

        ' A single Try wraps the whole walk, so a failed query, folder creation or copy ends the
        ' run and leaves a partly built output tree on disk.
        Try
            ' These strings are reused at every nesting depth. SubCapitulo3CodigoCorto in
            ' particular is reassigned in several branches, so at each use it holds whatever the
            ' current branch set last.
            Dim CodigoConcepto, CodigoConcepto_01, CodigoConcepto_03, Archivo_10, sCapituloNombreCorto, sCodigo, SubCapitulo1CodigoCorto, SubCapitulo2CodigoCorto, SubCapitulo3CodigoCorto As String
            ' Concept ids serve both as keys into pmt.Concepto and as folder names under
            ' pmt.rutaAdjuntos.
            Dim IdConceptoHijo, IdArchivoAdj, IdConcepto_10, IdConcepto_01, IdConcepto_02, IdConcepto_03 As Long
            Dim rstAdj As DataView
            Dim cmd As OleDbCommand
            Dim da As OleDbDataAdapter
            Dim ds As DataSet
            Dim ConceptoHijo, Concepto_10, Concepto_01, Concepto_02, Concepto_03 As clsConcepto
            Dim iFila, iNumAdjuntosConceptoCapitulo As Integer
            Dim msg, sql, titulo As String
            Dim i, j, ii, jj, KK As Integer
            ' it holds each full path returned by GetFiles; rutaOrigen is the per-concept
            ' attachment folder under pmt.rutaAdjuntos.
            Dim it, st, rutaOrigen, rutaArchivo, rutaDestino_Capitulo_16, rutaDestino_Capitulo_17, rutaDestino_Concepto_01, rutaDestino_Concepto_00, rutaDestino_Concepto_03 As String
            Dim descomp_10, descomp_01, descomp_02, descomp_03, descomp_04 As clsDescomposicion


            ' msg collects one line per concept found without attachments and is appended to the
            ' final message.
            msg = ""

            ' The trailing backslash matters because chapter names are concatenated onto this path
            ' with no separator.
            rutaDestino_Capitulo_16 = pmt.rutaDirectorio & "\Contenido CTE\"


            ' An existing output folder means an earlier run, so the method stops rather than
            ' merging into it. The check comes before any folder is created, so stopping here
            ' changes nothing on disk.
            If ExisteCarpeta(rutaDestino_Capitulo_16) Then
                MessageBox.Show("Antes de realizar una nueva generación elimine la carpeta 'Contenido' anterior", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            CrearCarpeta(rutaDestino_Capitulo_16)

            ' The wait cursor and progress bar are set only after the guard has passed, so the
            ' early exit leaves the form untouched.
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()

            ' Concept 0 is the root; each of its direct children becomes one chapter folder.
            descomp_10 = pmt.Concepto(0).Descomposicion

            For j = 0 To descomp_10.numeroHijos - 1
                ' Each decomposition row stores the child's concept id in its "hijo" column; the
                ' same lookup pattern repeats at every level.
                IdConcepto_10 = descomp_10.data_view(j)("hijo")
                Concepto_10 = pmt.Concepto(IdConcepto_10)
                Archivo_10 = Concepto_10.GetDataCodigo
                ' txtInfo shows the code of the concept in progress; the DoEvents calls further
                ' down let the form repaint it.
                frmMain.txtInfo.Text = Archivo_10
                ' Colons are not allowed in Windows file names, so they become " -", e.g. "Cap 1:
                ' Obras" becomes "Cap 1 - Obras". The deeper levels use their short texts without
                ' this replacement.
                sCapituloNombreCorto = Concepto_10.GetDataTextoCorto.Replace(":", " -")
                rutaDestino_Capitulo_17 = rutaDestino_Capitulo_16 & sCapituloNombreCorto
                CrearCarpeta(rutaDestino_Capitulo_17)

                descomp_01 = Concepto_10.Descomposicion
                For i = 0 To descomp_01.numeroHijos - 1
                    IdConcepto_01 = descomp_01.data_view(i)("hijo")
                    Concepto_01 = pmt.Concepto(IdConcepto_01)
                    CodigoConcepto_01 = Concepto_01.GetDataCodigo
                    frmMain.txtInfo.Text = CodigoConcepto_01

                    SubCapitulo1CodigoCorto = Concepto_01.GetDataTextoCorto

                    rutaDestino_Concepto_01 = rutaDestino_Capitulo_17 & "\" & SubCapitulo1CodigoCorto

                    ' A concept with subchapters gets a folder, and its children are walked as
                    ' another level. Otherwise its children are treated as leaves in the branch
                    ' further down.
                    If Concepto_01.contieneSubcapitulos Then

                        CrearCarpeta(rutaDestino_Concepto_01)
                        descomp_02 = Concepto_01.Descomposicion
                        For ii = 0 To descomp_02.numeroHijos - 1
                            IdConcepto_02 = descomp_02.data_view(ii)("hijo")
                            Concepto_02 = pmt.Concepto(IdConcepto_02)
                            sCodigo = Concepto_02.GetDataCodigo
                            frmMain.txtInfo.Text = sCodigo
                            SubCapitulo2CodigoCorto = Concepto_02.GetDataTextoCorto

                            rutaDestino_Concepto_00 = rutaDestino_Concepto_01 & "\" & SubCapitulo2CodigoCorto

                            ' The same split repeats one level deeper: subchapters get another
                            ' folder level, while other concepts have their children copied as
                            ' leaves.
                            If Concepto_02.contieneSubcapitulos Then

                                descomp_03 = Concepto_02.Descomposicion
                                CrearCarpeta(rutaDestino_Concepto_00)
                                ' Each concept at this level always gets a folder, even one with
                                ' no children, and its children are the leaves whose attachments
                                ' are copied.
                                For KK = 0 To descomp_03.numeroHijos - 1
                                    IdConcepto_03 = descomp_03.data_view(KK)("hijo")
                                    Concepto_03 = pmt.Concepto(IdConcepto_03)
                                    CodigoConcepto_03 = Concepto_03.GetDataCodigo
                                    frmMain.txtInfo.Text = CodigoConcepto_03
                                    SubCapitulo3CodigoCorto = Concepto_03.GetDataTextoCorto

                                    rutaDestino_Concepto_03 = rutaDestino_Concepto_00 & "\" & SubCapitulo3CodigoCorto
                                    CrearCarpeta(rutaDestino_Concepto_03)

                                    descomp_04 = Concepto_03.Descomposicion
                                    For jj = 0 To descomp_04.numeroHijos - 1
                                        IdConceptoHijo = descomp_04.data_view(jj)("hijo")
                                        ConceptoHijo = pmt.Concepto(IdConceptoHijo)
                                        CodigoConcepto = ConceptoHijo.GetDataCodigo
                                        frmMain.txtInfo.Text = CodigoConcepto
                                        ' This overwrites the variable with the leaf's own short
                                        ' text, which from here on names the leaf's optional
                                        ' subfolder inside rutaDestino_Concepto_03.
                                        SubCapitulo3CodigoCorto = ConceptoHijo.GetDataTextoCorto
                                        ' In this branch the files are found through the Adjuntos
                                        ' table, not by listing this folder.
                                        rutaOrigen = pmt.rutaAdjuntos & "\" & IdConceptoHijo

                                        ' A code containing "@" is skipped entirely: no query, no
                                        ' copy and no missing-attachment note.
                                        If Not CodigoConcepto.Contains("@") Then

                                            ' OleDb binds parameters by position, so the "?" takes
                                            ' the single parameter added below whatever its name.
                                            ' ORDER BY posicion makes files copy in their stored
                                            ' order.
                                            sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=? ORDER BY [posicion];"
                                            cmd = New OleDbCommand(sql, pmt.cnn)
                                            cmd.Parameters.Add("@id_concepto", OleDbType.Integer).Value = IdConceptoHijo
                                            da = New OleDbDataAdapter(cmd)
                                            ds = New DataSet
                                            ' Each leaf gets a fresh DataSet; the DataView reads
                                            ' the table back by the name given here.
                                            da.Fill(ds, "Adjuntos")
                                            rstAdj = New DataView(ds.Tables("Adjuntos"))
                                            iNumAdjuntosConceptoCapitulo = rstAdj.Count

                                            ' A leaf with no rows adds a note to msg and has
                                            ' nothing copied.
                                            If iNumAdjuntosConceptoCapitulo = 0 Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto & " no tiene archivos adjuntos"
                                        Else
                                            ' Clearing rstAdj and the count makes the copy block
                                            ' below skip this leaf instead of reusing the previous
                                            ' leaf's rows.
                                            rstAdj = Nothing
                                            iNumAdjuntosConceptoCapitulo = 0
                                        End If

                                        If iNumAdjuntosConceptoCapitulo > 0 Then
                                            ' Above three attachment rows the leaf gets its own
                                            ' subfolder. The one exception is a leaf whose short
                                            ' text equals this literal, which always goes flat.
                                            ' For example, 4 rows go into
                                            ' rutaDestino_Concepto_03\LeafName\, while 3 rows go
                                            ' straight into rutaDestino_Concepto_03.
                                            If iNumAdjuntosConceptoCapitulo > 3 And SubCapitulo3CodigoCorto <> "Kit solar Viessman" Then
                                                CrearCarpeta(rutaDestino_Concepto_03 & "\" & SubCapitulo3CodigoCorto)
                                                For iFila = 0 To rstAdj.Count - 1
                                                    ' nombre_archivo is used as the file name at both
                                                    ' source and destination. id_referencia, not the
                                                    ' leaf id, picks the source folder under
                                                    ' rutaAdjuntos, so a row can point at files stored
                                                    ' under another id.
                                                    st = rstAdj(iFila).Item("nombre_archivo")
                                                    IdArchivoAdj = rstAdj(iFila).Item("id_referencia")
                                                    titulo = rstAdj(iFila).Item("titulo")

                                                    ' Rows titled exactly "#" still count toward the
                                                    ' three-row threshold but are not copied. For
                                                    ' example, 4 rows with one "#" create the subfolder
                                                    ' and copy 3 files.
                                                    If Not titulo = "#" Then
                                                        rutaArchivo = pmt.rutaAdjuntos & "\" & IdArchivoAdj & "\" & st
                                                        CopiarArchivo(rutaArchivo, rutaDestino_Concepto_03 & "\" & SubCapitulo3CodigoCorto & "\" & st)
                                                    End If
                                                Next
                                            Else
                                                For iFila = 0 To rstAdj.Count - 1
                                                    st = rstAdj(iFila).Item("nombre_archivo")
                                                    IdArchivoAdj = rstAdj(iFila).Item("id_referencia")
                                                    titulo = rstAdj(iFila).Item("titulo")

                                                    If Not titulo = "#" Then
                                                        rutaArchivo = pmt.rutaAdjuntos & "\" & IdArchivoAdj & "\" & st
                                                        CopiarArchivo(rutaArchivo, rutaDestino_Concepto_03 & "\" & st)
                                                    End If
                                                Next
                                            End If
                                        End If

                                        ' The walk runs on the UI thread, so DoEvents after each
                                        ' leaf keeps the form responsive and lets txtInfo refresh.
                                        My.Application.DoEvents()
                                    Next
                                Next

                            Else

                                ' For a concept without subchapters, each child is examined on its
                                ' own. Its folder is created only if it has at least one child;
                                ' otherwise its own files are handled in the Else branch below.
                                descomp_03 = Concepto_02.Descomposicion
                                If descomp_03.numeroHijos > 0 Then
                                    CrearCarpeta(rutaDestino_Concepto_00)
                                    For jj = 0 To descomp_03.numeroHijos - 1
                                        IdConceptoHijo = descomp_03.data_view(jj)("hijo")
                                        ConceptoHijo = pmt.Concepto(IdConceptoHijo)
                                        CodigoConcepto = ConceptoHijo.GetDataCodigo
                                        ' "/ " becomes "_" so the slash does not split the folder
                                        ' path, e.g. "A/ B" becomes "A_B". A slash with no
                                        ' following space is left unchanged.
                                        SubCapitulo3CodigoCorto = ConceptoHijo.GetDataTextoCorto.Replace("/ ", "_")
                                        frmMain.txtInfo.Text = CodigoConcepto

                                        ' A child that is itself a chapter gets a folder. The
                                        ' table-listed attachments of each of its children are all
                                        ' copied flat into it, with no three-file threshold.
                                        If ConceptoHijo.esCapitulo Then
                                            rutaOrigen = pmt.rutaAdjuntos & "\" & IdConceptoHijo
                                            CrearCarpeta(rutaDestino_Concepto_00 & "\" & SubCapitulo3CodigoCorto)

                                            Dim Descomp_Capitulo As clsDescomposicion
                                            Descomp_Capitulo = ConceptoHijo.Descomposicion()
                                            For KK = 0 To Descomp_Capitulo.numeroHijos - 1
                                                ' IdConcepto_03 is reused here for the grandchild;
                                                ' both the query and the source id refer to it.
                                                IdConcepto_03 = Descomp_Capitulo.data_view(KK)("hijo")
                                                rutaOrigen = pmt.rutaAdjuntos & "\" & IdConcepto_03

                                                ' The "@" test and the missing-attachment note both
                                                ' use the chapter child's code, not the
                                                ' grandchild's. So one "@" in the chapter's code
                                                ' skips all of its children.
                                                If Not CodigoConcepto.Contains("@") Then

                                                    sql = "SELECT * FROM Adjuntos WHERE [id_concepto]=? ORDER BY [posicion];"
                                                    cmd = New OleDbCommand(sql, pmt.cnn)
                                                    cmd.Parameters.Add("@id_concepto", OleDbType.Integer).Value = IdConcepto_03
                                                    da = New OleDbDataAdapter(cmd)
                                                    ds = New DataSet
                                                    da.Fill(ds, "Adjuntos")
                                                    rstAdj = New DataView(ds.Tables("Adjuntos"))
                                                    iNumAdjuntosConceptoCapitulo = rstAdj.Count

                                                    If iNumAdjuntosConceptoCapitulo = 0 Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto & " no tiene archivos adjuntos"
                                                Else
                                                    rstAdj = Nothing
                                                    iNumAdjuntosConceptoCapitulo = 0
                                                End If

                                                If iNumAdjuntosConceptoCapitulo > 0 Then
                                                    For iFila = 0 To rstAdj.Count - 1
                                                        st = rstAdj(iFila).Item("nombre_archivo")
                                                        IdArchivoAdj = rstAdj(iFila).Item("id_referencia")
                                                        titulo = rstAdj(iFila).Item("titulo")

                                                        If Not titulo = "#" Then
                                                            rutaArchivo = pmt.rutaAdjuntos & "\" & IdArchivoAdj & "\" & st
                                                            CopiarArchivo(rutaArchivo, rutaDestino_Concepto_00 & "\" & SubCapitulo3CodigoCorto & "\" & st)
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        Else
                                            ' A non-chapter child has its attachments found as the
                                            ' top-level files of its id folder under rutaAdjuntos;
                                            ' the Adjuntos table is not consulted, so there is no
                                            ' "#" filtering here.
                                            rutaOrigen = pmt.rutaAdjuntos & "\" & IdConceptoHijo
                                            iNumAdjuntosConceptoCapitulo = 0
                                            ' VB's And evaluates both sides; files are counted
                                            ' only when the folder exists and the code has no "@".
                                            If ExisteCarpeta(rutaOrigen) And CodigoConcepto.Contains("@") = False Then
                                                ' This first pass only counts files, to choose the
                                                ' layout before anything is copied.
                                                For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                                    iNumAdjuntosConceptoCapitulo += 1
                                                Next

                                                ' An empty folder and a missing folder produce the
                                                ' same note. A code containing "@" produces none.
                                                If iNumAdjuntosConceptoCapitulo = 0 Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto & " no tiene archivos adjuntos"
                                            Else
                                                If CodigoConcepto.Contains("@") = False Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto & " no tiene archivos adjuntos"
                                            End If

                                            If iNumAdjuntosConceptoCapitulo > 0 Then
                                                ' The same threshold as the table branch applies:
                                                ' more than three files go into a subfolder named
                                                ' after the child, and one to three go straight into
                                                ' rutaDestino_Concepto_00.
                                                If iNumAdjuntosConceptoCapitulo > 3 Then
                                                    CrearCarpeta(rutaDestino_Concepto_00 & "\" & SubCapitulo3CodigoCorto)
                                                    For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                                        iNumAdjuntosConceptoCapitulo += 1
                                                        st = My.Computer.FileSystem.GetFileInfo(it).Name
                                                        CopiarArchivo(it, rutaDestino_Concepto_00 & "\" & SubCapitulo3CodigoCorto & "\" & st)
                                                    Next
                                                Else
                                                    For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                                        iNumAdjuntosConceptoCapitulo += 1
                                                        st = My.Computer.FileSystem.GetFileInfo(it).Name
                                                        CopiarArchivo(it, rutaDestino_Concepto_00 & "\" & st)
                                                    Next
                                                End If
                                            End If
                                        End If

                                        My.Application.DoEvents()
                                    Next
                                Else
                                    ' With no children, the concept's own folder files are copied
                                    ' into the parent subchapter folder, rutaDestino_Concepto_01.
                                    ' Its own folder rutaDestino_Concepto_00 is never created.
                                    rutaOrigen = pmt.rutaAdjuntos & "\" & IdConcepto_02
                                    iNumAdjuntosConceptoCapitulo = 0
                                    If ExisteCarpeta(rutaOrigen) And sCodigo.Contains("@") = False Then
                                        For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                            iNumAdjuntosConceptoCapitulo += 1
                                        Next

                                        If iNumAdjuntosConceptoCapitulo = 0 Then msg = msg & vbCrLf & "El concepto " & sCodigo & " no tiene archivos adjuntos"
                                    Else
                                        If sCodigo.Contains("@") = False Then msg = msg & vbCrLf & "El concepto " & sCodigo & " no tiene archivos adjuntos"
                                    End If

                                    If iNumAdjuntosConceptoCapitulo > 0 Then
                                        For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                            iNumAdjuntosConceptoCapitulo += 1
                                            st = My.Computer.FileSystem.GetFileInfo(it).Name
                                            CopiarArchivo(it, rutaDestino_Concepto_01 & "\" & st)
                                        Next
                                    End If
                                End If
                            End If

                            ' Yields to the message loop once per concept at this level, in
                            ' addition to the per-leaf calls.
                            My.Application.DoEvents()
                        Next

                    Else

                        ' A second-level concept without subchapters treats its children as
                        ' leaves. Each leaf's files come from its id folder, using the same rule
                        ' of a subfolder for more than three files, inside
                        ' rutaDestino_Concepto_01.
                        descomp_02 = Concepto_01.Descomposicion
                        If descomp_02.numeroHijos > 0 Then
                            CrearCarpeta(rutaDestino_Concepto_01)
                            For jj = 0 To descomp_02.numeroHijos - 1
                                IdConceptoHijo = descomp_02.data_view(jj)("hijo")
                                ConceptoHijo = pmt.Concepto(IdConceptoHijo)
                                CodigoConcepto = ConceptoHijo.GetDataCodigo
                                ' The leaf's short text is used as a subfolder name with no
                                ' character replacement.
                                SubCapitulo3CodigoCorto = ConceptoHijo.GetDataTextoCorto
                                frmMain.txtInfo.Text = CodigoConcepto

                                rutaOrigen = pmt.rutaAdjuntos & "\" & IdConceptoHijo
                                iNumAdjuntosConceptoCapitulo = 0

                                ' Counting happens before copying so the more-than-three decision
                                ' is known in advance; "@" codes skip both the count and the note.
                                If ExisteCarpeta(rutaOrigen) And CodigoConcepto.Contains("@") = False Then
                                    For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                        iNumAdjuntosConceptoCapitulo += 1
                                    Next

                                    If iNumAdjuntosConceptoCapitulo = 0 Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto & " no tiene archivos adjuntos"
                                Else
                                    If CodigoConcepto.Contains("@") = False Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto & " no tiene archivos adjuntos"
                                End If

                                If iNumAdjuntosConceptoCapitulo > 0 Then
                                    If iNumAdjuntosConceptoCapitulo > 3 Then
                                        CrearCarpeta(rutaDestino_Concepto_01 & "\" & SubCapitulo3CodigoCorto)
                                        For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                            iNumAdjuntosConceptoCapitulo += 1
                                            st = My.Computer.FileSystem.GetFileInfo(it).Name
                                            CopiarArchivo(it, rutaDestino_Concepto_01 & "\" & SubCapitulo3CodigoCorto & "\" & st)
                                        Next
                                    Else
                                        For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                            iNumAdjuntosConceptoCapitulo += 1
                                            st = My.Computer.FileSystem.GetFileInfo(it).Name
                                            CopiarArchivo(it, rutaDestino_Concepto_01 & "\" & st)
                                        Next
                                    End If
                                End If

                                My.Application.DoEvents()
                            Next
                        Else
                            ' A second-level concept with no children at all is treated as a leaf
                            ' itself, using the files in its own id folder.
                            rutaOrigen = pmt.rutaAdjuntos & "\" & IdConcepto_01
                            iNumAdjuntosConceptoCapitulo = 0

                            If ExisteCarpeta(rutaOrigen) And CodigoConcepto_01.Contains("@") = False Then
                                For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                    iNumAdjuntosConceptoCapitulo += 1
                                Next

                                If iNumAdjuntosConceptoCapitulo = 0 Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto_01 & " no tiene archivos adjuntos"
                            Else
                                If CodigoConcepto_01.Contains("@") = False Then msg = msg & vbCrLf & "El concepto " & CodigoConcepto_01 & " no tiene archivos adjuntos"
                            End If

                            ' Here the count decides where the files go rather than whether a
                            ' subfolder is made. More than three files create the concept's folder
                            ' and go into it. One to three files go straight into the chapter
                            ' folder, e.g. 2 files end up in rutaDestino_Capitulo_17\file, and no
                            ' folder is made for the concept.
                            If iNumAdjuntosConceptoCapitulo > 3 Then
                                CrearCarpeta(rutaDestino_Concepto_01)
                                For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                    iNumAdjuntosConceptoCapitulo += 1
                                    st = My.Computer.FileSystem.GetFileInfo(it).Name
                                    CopiarArchivo(it, rutaDestino_Concepto_01 & "\" & st)
                                Next
                            ElseIf iNumAdjuntosConceptoCapitulo > 0 Then
                                For Each it In My.Computer.FileSystem.GetFiles(rutaOrigen, FileIO.SearchOption.SearchTopLevelOnly)
                                    iNumAdjuntosConceptoCapitulo += 1
                                    st = My.Computer.FileSystem.GetFileInfo(it).Name
                                    CopiarArchivo(it, rutaDestino_Capitulo_17 & "\" & st)
                                Next
                            End If
                        End If
                    End If

                Next

                ' Yields once more after each chapter.
                My.Application.DoEvents()
            Next

            ' Progress bar and cursor are restored here once the whole tree has been processed,
            ' or in the Catch block if the run stops early.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' Each note in msg starts with a line break, so the notes appear one per line below
            ' the heading. With no notes, only the heading is shown.
            MessageBox.Show("Generación finalizada " & msg, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' The log entry is prefixed with the method name. The UI is then restored exactly as
            ' on the normal path.
            AddLog("modWeb.CrearIndices_CTE: " & ex.Message)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The user is asked to delete the partial output because the guard at the start would
            ' otherwise refuse the next run.
            MessageBox.Show("Error durante la generación: " & ex.Message & vbCrLf & "Elimine la carpeta 'Contenido' generada antes de volver a intentarlo", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Module
