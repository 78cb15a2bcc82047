' Builds two kinds of web output from program data. CrearIndices_Pymes walks the concept tree from
' pmt.Concepto(0) down four levels. It mirrors that tree as folders under the project's 'Contenido
' pymes' folder and copies each leaf concept's attachment files there, looking them up in the
' Adjuntos table over pmt.cnn. CrearIndices_Directorio reads a user-chosen Access database and
' writes a combined HTML company directory from per-chapter listings, plus a SQL script that
' refills a search table with each company's words. Both set frmMain's cursor and progress bar,
' restore them whether the run succeeds or fails, and log errors through AddLog.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO

Partial Module modWeb

    ''' <summary>
    ''' Mirrors the concept tree as nested folders: sector, company type, then partner type when the
    ''' company type has subchapters, and finally leaf concepts whose attachments are copied. When a
    ''' company type has no subchapters, its children are treated as leaves and their files go
    ''' straight into the company type folder. Leaves with no attachment rows are collected in
    ''' mensaje and listed in the closing message box.
    ''' </summary>
    Public Sub CrearIndices_Pymes()
        Try
            Dim comando As OleDb.OleDbCommand
            Dim codigoConcepto01, codigoConcepto02, codigoConcepto03, codigoConcepto04 As String
            Dim concepto01 As clsConcepto
            Dim concepto02 As clsConcepto
            Dim concepto03 As clsConcepto
            Dim concepto04 As clsConcepto
            Dim ficha01, ficha02, ficha03, ficha04 As clsDescomposicion
            Dim dataView02 As DataView
            Dim idConcepto01, idConcepto02, idConcepto03, idConcepto04 As Long
            Dim i, j, k, l, m As Integer
            Dim nombreArchivoMarco As String
            Dim numArchivosMarco As Integer
            Dim origen, destino, rutaCarpetaMarcos, rutaCarpetaEmpresa, rutaTipoEmpresa, rutaCarpetaSocios, tipoRaton As String
            Dim adaptador As OleDb.OleDbDataAdapter
            Dim mensaje As String
            Dim conjuntoDatos As DataSet
            mensaje = ""
            rutaCarpetaMarcos = pmt.rutaDirectorio & "\Contenido pymes\"
            ' Refusing to run when the output folder already exists keeps files from an earlier
            ' run from mixing with the new ones, so the user must delete the folder by hand first.
            If ExisteCarpeta(rutaCarpetaMarcos) Then
                MessageBox.Show("Antes de realizar una nueva generación elimine la carpeta 'Contenido' anterior", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                CrearCarpeta(rutaCarpetaMarcos)
            End If
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()
            ' Concept 0 is taken as the root, and the 'hijo' column of its decomposition view
            ' gives the sector concepts.
            ficha01 = pmt.Concepto(0).Descomposicion
            'sectores
            For i = 0 To ficha01.numeroHijos() - 1 Step 1
                idConcepto01 = ficha01.data_view(i).Item("hijo")
                concepto01 = pmt.Concepto(idConcepto01)
                codigoConcepto01 = concepto01.GetDataCodigo()

                'actualizar barra progreso
                frmMain.txtInfo.Text = codigoConcepto01

                ' Folders are named after the concept's short text, so two sectors with the same
                ' short text share one folder.
                nombreArchivoMarco = concepto01.GetDataTextoCorto()
                rutaCarpetaEmpresa = rutaCarpetaMarcos & nombreArchivoMarco
                CrearCarpeta(rutaCarpetaEmpresa)
                ficha02 = concepto01.Descomposicion()

                'tipo empresa
                For j = 0 To ficha02.numeroHijos() - 1 Step 1
                    idConcepto02 = ficha02.data_view(j).Item("hijo")
                    concepto02 = pmt.Concepto(idConcepto02)
                    codigoConcepto02 = concepto02.GetDataCodigo()

                    'actualizar barra progreso
                    frmMain.txtInfo.Text = codigoConcepto02

                    nombreArchivoMarco = concepto02.GetDataTextoCorto()
                    If nombreArchivoMarco.Contains("(") Then
                        ' This drops the "(" with everything after it, and any spaces before it.
                        ' "Limitada (SL)" gives the folder "Limitada".
                        rutaTipoEmpresa = rutaCarpetaEmpresa & "\" & nombreArchivoMarco.Substring(0, nombreArchivoMarco.IndexOf("(")).TrimEnd()
                    Else
                        rutaTipoEmpresa = rutaCarpetaEmpresa & "\" & nombreArchivoMarco
                    End If
                    CrearCarpeta(rutaTipoEmpresa)
                    ficha03 = concepto02.Descomposicion()

                    'tipo socio
                    If concepto02.contieneSubcapitulos() Then
                        For k = 0 To ficha03.numeroHijos() - 1 Step 1
                            idConcepto03 = ficha03.data_view(k).Item("hijo")
                            concepto03 = pmt.Concepto(idConcepto03)
                            codigoConcepto03 = concepto03.GetDataCodigo()

                            'actualizar barra progreso
                            frmMain.txtInfo.Text = codigoConcepto03

                            nombreArchivoMarco = concepto03.GetDataTextoCorto()
                            rutaCarpetaSocios = rutaTipoEmpresa & "\" & nombreArchivoMarco
                            CrearCarpeta(rutaCarpetaSocios)
                            ficha04 = concepto03.Descomposicion

                            'tipo ratón
                            For l = 0 To ficha04.numeroHijos() - 1 Step 1
                                idConcepto04 = ficha04.data_view(l).Item("hijo")
                                concepto04 = pmt.Concepto(idConcepto04)
                                codigoConcepto04 = concepto04.GetDataCodigo()

                                'actualizar barra progreso
                                frmMain.txtInfo.Text = codigoConcepto04

                                ' Windows file names cannot contain colons, so each colon becomes
                                ' ' -' before the text is used as a folder name; for example
                                ' 'Tipo: A' becomes 'Tipo - A'.
                                tipoRaton = concepto04.GetDataTextoCorto().Replace(":", " -")

                                destino = pmt.rutaDirectorio & "\" & idConcepto04

                                'recuperamos el campo 'marcos' de la base de datos
                                If Not codigoConcepto04.Contains("@") Then
                                    ' Codes containing '@' skip this query and get a count of zero
                                    ' without being added to mensaje. Otherwise rows come back in
                                    ' 'posicion' order, which is the order the files are copied
                                    ' in.
                                    comando = New OleDb.OleDbCommand("SELECT * FROM Adjuntos WHERE [id_concepto]=" & idConcepto04 & " ORDER BY [posicion];", pmt.cnn)
                                    adaptador = New OleDb.OleDbDataAdapter(comando)
                                    conjuntoDatos = New DataSet()
                                    adaptador.Fill(conjuntoDatos, "Adjuntos")
                                    dataView02 = New DataView(conjuntoDatos.Tables("Adjuntos"))
                                    numArchivosMarco = dataView02.Count
                                    If numArchivosMarco = 0 Then
                                        mensaje = mensaje & vbCrLf & "El concepto " & codigoConcepto04 & " no tiene archivos adjuntos"
                                    End If
                                Else
                                    ' Leaving the view as Nothing is harmless, because a zero
                                    ' count skips both copy branches below, and those branches are
                                    ' the only readers of dataView02.
                                    dataView02 = Nothing
                                    numArchivosMarco = 0
                                End If

                                'procesamos la info
                                If numArchivosMarco = 1 Then
                                    'hay un solo archivo. Lo pasamos directamente de el.
                                    For m = 0 To dataView02.Count - 1
                                        'recogemos datos del descriptor. Lo colocamos en su lugar y con su nombre
                                        nombreArchivoMarco = dataView02.Item(m).Item("nombre_archivo")
                                        ' The source folder comes from the row's id_referencia,
                                        ' not the leaf's own id, so a leaf can reuse files stored
                                        ' under another concept's folder. This assignment also
                                        ' overwrites idConcepto04 for the rest of the iteration.
                                        idConcepto04 = dataView02.Item(m).Item("id_referencia")
                                        'ignoramos si es cuerpo de texto
                                        Dim titulo As String = dataView02.Item(m).Item("titulo")
                                        ' Rows titled '#' are skipped, so a lone attachment titled
                                        ' '#' copies nothing and is not reported in mensaje.
                                        If titulo <> "#" Then
                                            origen = pmt.rutaAdjuntos & "\" & idConcepto04 & "\" & nombreArchivoMarco
                                            ' With exactly one attachment, the file goes straight
                                            ' into the partner folder under its stored name.
                                            CopiarArchivo(origen, rutaCarpetaSocios & "\" & nombreArchivoMarco)
                                        End If
                                    Next
                                ElseIf numArchivosMarco > 0 Then
                                    'hay más de un archivo. Hay que meterlos en una carpeta con el nombre del tipo de ratón
                                    CrearCarpeta(rutaCarpetaSocios & "\" & tipoRaton)
                                    ' Each file keeps its stored name inside the subfolder, so two
                                    ' rows with the same nombre_archivo target the same
                                    ' destination path. The subfolder is created even when every
                                    ' row is titled '#'.
                                    For m = 0 To dataView02.Count - 1
                                        nombreArchivoMarco = dataView02.Item(m).Item("nombre_archivo")
                                        idConcepto04 = dataView02.Item(m).Item("id_referencia")
                                        'ignoramos si es cuerpo de texto
                                        Dim titulo As String = dataView02.Item(m).Item("titulo")
                                        If titulo <> "#" Then
                                            origen = pmt.rutaAdjuntos & "\" & idConcepto04 & "\" & nombreArchivoMarco
                                            CopiarArchivo(origen, rutaCarpetaSocios & "\" & tipoRaton & "\" & nombreArchivoMarco)
                                        End If
                                    Next
                                End If

                                'machacamos la info en pantalla
                                My.Application.DoEvents()
                            Next
                        Next
                    Else
                        'si no hay subcapítulos, copiamos directamente a la carpeta anterior
                        For l = 0 To ficha03.numeroHijos() - 1 Step 1
                            ' Same steps as the partner-level loop above, except that destinations
                            ' are built from rutaTipoEmpresa.
                            idConcepto04 = ficha03.data_view(l).Item("hijo")
                            concepto04 = pmt.Concepto(idConcepto04)
                            codigoConcepto04 = concepto04.GetDataCodigo()

                            'actualizar barra progreso
                            frmMain.txtInfo.Text = codigoConcepto04

                            tipoRaton = concepto04.GetDataTextoCorto().Replace(":", " -")
                            destino = pmt.rutaDirectorio & "\" & idConcepto04

                            'recuperamos el campo 'marcos' de la base de datos
                            If Not codigoConcepto04.Contains("@") Then
                                comando = New OleDb.OleDbCommand("SELECT * FROM Adjuntos WHERE [id_concepto]=" & idConcepto04 & " ORDER BY [posicion];", pmt.cnn)
                                adaptador = New OleDb.OleDbDataAdapter(comando)
                                conjuntoDatos = New DataSet()
                                adaptador.Fill(conjuntoDatos, "Adjuntos")
                                dataView02 = New DataView(conjuntoDatos.Tables("Adjuntos"))
                                numArchivosMarco = dataView02.Count
                                If numArchivosMarco = 0 Then
                                    mensaje = mensaje & vbCrLf & "El concepto " & codigoConcepto04 & " no tiene archivos adjuntos"
                                End If
                            Else
                                dataView02 = Nothing
                                numArchivosMarco = 0
                            End If

                            'procesamos la info
                            If numArchivosMarco = 1 Then
                                'hay un solo archivo. Lo pasamos directamente de el.
                                For m = 0 To dataView02.Count - 1
                                    'recogemos datos del descriptor. Lo colocamos en su lugar y con su nombre
                                    nombreArchivoMarco = dataView02.Item(m).Item("nombre_archivo")
                                    idConcepto04 = dataView02.Item(m).Item("id_referencia")
                                    'ignoramos si es cuerpo de texto
                                    Dim titulo As String = dataView02.Item(m).Item("titulo")
                                    If titulo <> "#" Then
                                        origen = pmt.rutaAdjuntos & "\" & idConcepto04 & "\" & nombreArchivoMarco
                                        ' A single attachment is placed in the company type folder
                                        ' itself.
                                        CopiarArchivo(origen, rutaTipoEmpresa & "\" & nombreArchivoMarco)
                                    End If
                                Next
                            ElseIf numArchivosMarco > 0 Then
                                'hay más de un archivo. Hay que meterlos en una carpeta con el nombre del tipo de ratón
                                CrearCarpeta(rutaTipoEmpresa & "\" & tipoRaton)
                                For m = 0 To dataView02.Count - 1
                                    'recogemos datos del descriptor. Lo colocamos en su lugar y con su nombre
                                    nombreArchivoMarco = dataView02.Item(m).Item("nombre_archivo")
                                    idConcepto04 = dataView02.Item(m).Item("id_referencia")
                                    'ignoramos si es cuerpo de texto
                                    Dim titulo As String = dataView02.Item(m).Item("titulo")
                                    If titulo <> "#" Then
                                        origen = pmt.rutaAdjuntos & "\" & idConcepto04 & "\" & nombreArchivoMarco
                                        ' Two or more attachments go into a subfolder named after
                                        ' the leaf's colon-cleaned short text, inside the company
                                        ' type folder.
                                        CopiarArchivo(origen, rutaTipoEmpresa & "\" & tipoRaton & "\" & nombreArchivoMarco)
                                    End If
                                Next
                            End If

                            'machacamos la info en pantalla
                            My.Application.DoEvents()
                        Next
                    End If
                Next
            Next
            ' Reached only after every loop finishes. The message appends each missing-attachment
            ' line from mensaje, each starting on a new line.
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Generación finalizada " & mensaje, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Any failure, such as a query or copy error partway through, stops the whole
            ' generation. Folders and files already made stay on disk, so the next run refuses to
            ' start until 'Contenido pymes' is deleted.
            AddLog("modWeb.CrearIndices_Pymes: " & ex.Message)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error durante la generación: " & ex.Message, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for an Access .mdb file and writes next to it a Contenido folder passed to each chapter
    ''' call, directorio_empresas_completo.html holding every chapter's company listing, and
    ''' indexar_empresas.sql holding search words. The stream, writer and connection are declared
    ''' outside Try so the Catch block can close whichever of them were opened.
    ''' </summary>
    Public Sub CrearIndices_Directorio()
        Dim flujoArchivo As FileStream = Nothing
        Dim stringWriter As StreamWriter = Nothing
        Dim conexion As OleDb.OleDbConnection = Nothing
        Try
            Dim referencia, referencias() As String
            Dim referenciaEmpresa As String
            Dim indice, indiceReferencia As Integer
            Dim rutaFichero As String
            Dim vistaDatos As DataView
            Dim idEmpresa As Long
            Dim nombreEmpresa, sectorEmpresa, direccionEmpresa, webEmpresa As String
            Dim rutaDirectorio, rutaCapituloCompleto As String
            Dim origen As String
            Dim listadoEmpresas As String
            Dim listadoCapitulo As String
            Dim contenidoFichero As String
            Dim adaptador As OleDb.OleDbDataAdapter
            Dim conjuntoDatos As DataSet
            Dim comando As OleDb.OleDbCommand
            Dim codigoCapitulo As String
            Dim nombreCapitulo As String
            Dim consulta As String

            'leemos el archivo
            With frmMain.ofdAbrir
                .Title = "Seleccione el archivo origen (directorio.mdb)"
                .FileName = ""
                .Filter = "Archivos de bases de datos (*.mdb)|*.mdb"
                .InitialDirectory = "D:\DALRODEX.Desarrollo\"
                ' With CheckFileExists off, the dialog accepts any name, so existence is checked
                ' by ExisteArchivo below instead.
                .CheckFileExists = False

                If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                If .FileName = "" Then Exit Sub
                If Not ExisteArchivo(.FileName) Then
                    MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                origen = .FileName()
            End With

            frmMain.Cursor = Cursors.WaitCursor

            conexion = New OleDb.OleDbConnection
            ' The Jet 4.0 OLE DB provider opens the chosen .mdb directly. The connection stays
            ' open through both parts and is closed at the end or in Catch.
            conexion.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & origen
            conexion.Open()

            consulta = "SELECT * FROM capitulos ORDER BY codigo"
            comando = New OleDb.OleDbCommand(consulta, conexion)
            adaptador = New OleDb.OleDbDataAdapter(comando)
            conjuntoDatos = New DataSet()
            adaptador.Fill(conjuntoDatos, "capitulos")
            ' Chapters are ordered by codigo, and that order is the order of the sections in the
            ' combined HTML page.
            vistaDatos = New DataView(conjuntoDatos.Tables("capitulos"))

            'colocamos empezamos creando los listados individuales
            'creamos los directorios
            rutaDirectorio = Path.Combine(Path.GetDirectoryName(origen), "Contenido") & "\"
            ' The Contenido folder and the output paths are built from the database's folder, so
            ' they differ from the database path whatever the file is named.
            CrearCarpeta(rutaDirectorio)

            'colocamos cada archivo dentro
            rutaCapituloCompleto = Path.Combine(Path.GetDirectoryName(origen), "directorio_empresas_completo.html")
            contenidoFichero = ""
            ' The page is built as one string, with bracket markers standing in for tabs, quotes
            ' and line breaks, so the literals need no doubled quotes.
            contenidoFichero &= "<!DOCTYPE html>[=]"
            contenidoFichero &= "<html>[=]"
            contenidoFichero &= "<head>[=]"
            contenidoFichero &= "[»]<meta http-equiv=[']content-type['] content=[']text/html;charset=iso-8859-1[']>[=]"
            contenidoFichero &= "[»]<title>PREOC 2017 - Directorio de Empresas</title>[=]"
            contenidoFichero &= "</head>[=]"
            contenidoFichero &= "<body style=[']color:black;background-image:url('img/bgPREOC.jpg');width:1024px;margin-left:auto;margin-right:auto[']>[=]"
            contenidoFichero &= "<br>[=]"
            contenidoFichero &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            contenidoFichero &= "<tr><td style=[']text-align:center;font-family:arial;font-size:15;color:white;font-weight:bold;text-decoration:none[']>[=]"
            contenidoFichero &= "PREOC 2017 - DIRECTORIO DE EMPRESAS"
            contenidoFichero &= "</td></tr></table><br>[=]"
            ' The bar's range is the chapter count, and each step passes the zero-based index, so
            ' the last chapter reports Count - 1.
            frmMain.IniciarBarraProgreso(vistaDatos.Count)
            For indice = 0 To vistaDatos.Count - 1
                frmMain.AsignarPorcentajeProgreso(indice)

                codigoCapitulo = vistaDatos(indice).Item("codigo").ToString
                nombreCapitulo = vistaDatos(indice).Item("nombre").ToString

                ' Each chapter call gets the open connection, the chapter code and name, and the
                ' Contenido path. The string returned by CrearIndices_EmpresasCapitulo is appended
                ' in chapter order.
                CrearIndices_DirectorioCapitulo(conexion, codigoCapitulo, nombreCapitulo, rutaDirectorio)
                listadoEmpresas = CrearIndices_EmpresasCapitulo(conexion, codigoCapitulo, nombreCapitulo)
                contenidoFichero &= listadoEmpresas
            Next
            contenidoFichero &= "[»]<table style=[']margin-left:auto;margin-right:auto;width:95%;background:black[']>[=]"
            contenidoFichero &= "<tr><td>&nbsp;</td></tr></table>[=]"
            contenidoFichero &= "</body></html>[=]"
            ' This runs after every chapter listing has been appended, so any markers in those
            ' listings are expanded as well. [ ] becomes &nbsp;, while [»], ['] and [=] become
            ' tab, double quote and CRLF.
            contenidoFichero = contenidoFichero.Replace("[»]", vbTab).Replace("[']", Chr(34)).Replace("[=]", vbCrLf).Replace("[ ]", "&nbsp;")
            ' Opening with FileMode.Create and closing at once leaves an empty file and truncates
            ' any earlier one. Reopening with FileMode.Open then writes from the start.
            flujoArchivo = New FileStream(rutaCapituloCompleto, FileMode.Create, FileAccess.Write)
            flujoArchivo.Close()
            flujoArchivo = New FileStream(rutaCapituloCompleto, FileMode.Open, FileAccess.Write)
            'colocamos la lista en el fichero
            stringWriter = New StreamWriter(flujoArchivo, System.Text.Encoding.GetEncoding(1252))
            ' The whole page is written in one call, using the Windows-1252 code page.
            stringWriter.Write(contenidoFichero)
            stringWriter.Close()
            flujoArchivo.Close()

            'PARTE DOS.- CREACIÓN DEL FICHERO DE BÚSQUEDAS
            'Obtenemos la lista de todas las empresas
            rutaFichero = Path.Combine(Path.GetDirectoryName(origen), "indexar_empresas.sql")
            ' The same create-then-reopen sequence empties any earlier script before the new lines
            ' are written.
            flujoArchivo = New FileStream(rutaFichero, FileMode.Create, FileAccess.Write)
            flujoArchivo.Close()
            flujoArchivo = New FileStream(rutaFichero, FileMode.Open, FileAccess.Write)
            stringWriter = New StreamWriter(flujoArchivo, System.Text.Encoding.GetEncoding(1252))

            ' borramos los datos previos
            consulta = "DELETE FROM YIU_Busqueda;"
            ' The script first empties YIU_Busqueda, so running it replaces the search data rather
            ' than adding to it.
            stringWriter.WriteLine(consulta)

            ' obtenemos nuevos datos
            consulta = "SELECT * FROM empresas ORDER BY id"
            comando = New OleDb.OleDbCommand(consulta, conexion)
            adaptador = New OleDb.OleDbDataAdapter(comando)
            conjuntoDatos = New DataSet()
            adaptador.Fill(conjuntoDatos, "empresas")
            vistaDatos = New DataView(conjuntoDatos.Tables("empresas"))

            frmMain.IniciarBarraProgreso(vistaDatos.Count)
            For indice = 0 To vistaDatos.Count - 1
                frmMain.AsignarPorcentajeProgreso(indice)

                nombreEmpresa = vistaDatos(indice).Item("nombre").ToString
                sectorEmpresa = vistaDatos(indice).Item("sector").ToString
                direccionEmpresa = vistaDatos(indice).Item("direccion").ToString
                webEmpresa = vistaDatos(indice).Item("web").ToString
                idEmpresa = vistaDatos(indice).Item("id")

                ' The four text fields are joined with spaces and passed through DeltaCase and
                ' Trocear. The next line treats the result as a run of items wrapped in angle
                ' brackets.
                referenciaEmpresa = Trocear(DeltaCase(nombreEmpresa & " " & sectorEmpresa & " " & direccionEmpresa & " " & webEmpresa))
                ' For example, '<casa><de><obras>' becomes 'casa[|]de[|]obras', which Split turns
                ' into casa, de and obras.
                referenciaEmpresa = referenciaEmpresa.Replace("><", "[|]").Replace("<", "").Replace(">", "")
                referencias = Split(referenciaEmpresa, "[|]")

                ' referenciaEmpresa is reused as a pipe-delimited list of the words already
                ' written for this company. After 'casa' it holds '|casa|', so a second 'casa' is
                ' found and skipped, and the surrounding pipes stop 'obra' from matching inside
                ' 'obras'.
                referenciaEmpresa = "|"
                For indiceReferencia = 0 To referencias.Count - 1
                    referencia = referencias(indiceReferencia)
                    ' Only words of three or more characters are indexed, so in the example above
                    ' 'de' is dropped.
                    If referencia.Length > 2 Then
                        If Not referenciaEmpresa.Contains("|" & referencia & "|") Then
                            ' Single quotes in the word are doubled for the SQL literal, and the
                            ' company id is written as a quoted string. Each distinct word of a
                            ' company gets one INSERT line.
                            consulta = "INSERT INTO YIU_Busqueda(codigo, palabra) VALUES('" & idEmpresa & "', '" & referencia.Replace("'", "''") & "');"
                            stringWriter.WriteLine(consulta)
                            referenciaEmpresa &= referencia & "|"
                        End If
                    End If
                Next
            Next
            stringWriter.Close()
            flujoArchivo.Close()

            ' Reached only when both parts succeed. The connection is closed here, and the Catch
            ' block closes it otherwise.
            conexion.Close()
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Creado directorio empresas", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLog("modWeb.CrearIndices_Directorio: " & ex.Message)
            ' Closing the writer also closes its underlying stream. The separate Close on
            ' flujoArchivo covers the case where the stream was opened but the writer was not yet
            ' created.
            If stringWriter IsNot Nothing Then stringWriter.Close()
            If flujoArchivo IsNot Nothing Then flujoArchivo.Close()
            If conexion IsNot Nothing Then conexion.Close()
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Error al crear el directorio de empresas: " & ex.Message, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
