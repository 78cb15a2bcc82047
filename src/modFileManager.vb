Imports System.IO

''' <summary>
''' File and folder operations used across the program. Paths arrive Windows style, with "\"
''' separators; RutaLocal turns them into the separator of the running system.
''' </summary>
Module modFileManager

    ''' <summary>
    ''' "C:\Obras\a.pm7" stays as is on Windows; elsewhere every "\" becomes "/".
    ''' </summary>
    Public Function RutaLocal(ByVal ruta As String) As String
        If ruta Is Nothing Then Return ""
        If Path.DirectorySeparatorChar = "\"c Then Return ruta
        Return ruta.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    Public Function ExisteArchivo(ByVal ruta As String) As Boolean
        If ruta = "" Then Return False
        Return File.Exists(RutaLocal(ruta))
    End Function

    Public Function ExisteCarpeta(ByVal ruta As String) As Boolean
        If ruta = "" Then Return False
        Return Directory.Exists(RutaLocal(ruta))
    End Function

    ''' <summary>
    ''' Copies to a full file path, overwriting a file already there; a missing destination folder is created.
    ''' </summary>
    Public Sub CopiarArchivo(ByVal origen As String, ByVal destino As String)
        Try
            CrearCarpeta(Path.GetDirectoryName(RutaLocal(destino)))
            File.Copy(RutaLocal(origen), RutaLocal(destino), True)
        Catch ex As Exception
            AddLog("modFileManager.CopiarArchivo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A missing file is not an error.
    ''' </summary>
    Public Sub EliminarArchivo(ByVal ruta As String)
        Try
            If ExisteArchivo(ruta) Then
                File.SetAttributes(RutaLocal(ruta), FileAttributes.Normal)
                File.Delete(RutaLocal(ruta))
            End If
        Catch ex As Exception
            AddLog("modFileManager.EliminarArchivo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the folder and any missing parents; a trailing "\" is allowed.
    ''' </summary>
    Public Sub CrearCarpeta(ByVal ruta As String)
        Try
            If ruta <> "" Then Directory.CreateDirectory(RutaLocal(ruta))
        Catch ex As Exception
            AddLog("modFileManager.CrearCarpeta: " & ex.Message)
        End Try
    End Sub

    Public Sub EliminarCarpeta(ByVal ruta As String)
        Try
            If ExisteCarpeta(ruta) Then Directory.Delete(RutaLocal(ruta), True)
        Catch ex As Exception
            AddLog("modFileManager.EliminarCarpeta: " & ex.Message)
        End Try
    End Sub

    Public Sub CopiarCarpeta(ByVal origen As String, ByVal destino As String)
        Try
            Dim o As String = RutaLocal(origen), d As String = RutaLocal(destino)
            Directory.CreateDirectory(d)
            For Each archivo As String In Directory.GetFiles(o)
                File.Copy(archivo, Path.Combine(d, Path.GetFileName(archivo)), True)
            Next
            For Each carpeta As String In Directory.GetDirectories(o)
                CopiarCarpeta(carpeta, Path.Combine(d, Path.GetFileName(carpeta)))
            Next
        Catch ex As Exception
            AddLog("modFileManager.CopiarCarpeta: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' nuevo_nombre is a bare name: the file keeps its folder. False when it cannot be renamed.
    ''' </summary>
    Public Function RenombrarArchivo(ByVal ruta As String, ByVal nuevo_nombre As String) As Boolean
        Try
            Dim r As String = RutaLocal(ruta)
            File.Move(r, Path.Combine(Path.GetDirectoryName(r), nuevo_nombre))
            Return True
        Catch ex As Exception
            AddLog("modFileManager.RenombrarArchivo: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' nuevo_nombre is a bare name, e.g. "C:\Obras\Casa\-57" with "57" gives "C:\Obras\Casa\57".
    ''' A missing folder is left alone.
    ''' </summary>
    Public Sub RenombrarCarpeta(ByVal ruta As String, ByVal nuevo_nombre As String)
        Try
            Dim r As String = RutaLocal(ruta).TrimEnd(Path.DirectorySeparatorChar)
            If Directory.Exists(r) Then Directory.Move(r, Path.Combine(Path.GetDirectoryName(r), nuevo_nombre))
        Catch ex As Exception
            AddLog("modFileManager.RenombrarCarpeta: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the file into directorio_copias_seguridad as "titulo yyyyMMdd_HHmmss_fff.ext" and
    ''' returns the copy's path. A backup taken as part of the regular cycle (actualizar_hora)
    ''' restarts the clock and move count that modUndo uses to time the next one.
    ''' </summary>
    Public Function BackupArchivo(ByVal titulo As String, ByVal ruta As String, ByVal mostrar_mensaje As Boolean, ByVal actualizar_hora As Boolean) As String
        Try
            For Each c As Char In Path.GetInvalidFileNameChars
                titulo = titulo.Replace(c, "_"c)
            Next
            titulo = titulo.Replace("\"c, "_"c).Replace(":"c, "_"c)
            CrearCarpeta(directorio_copias_seguridad)
            Dim copia As String = directorio_copias_seguridad & titulo & " " & Now.ToString("yyyyMMdd_HHmmss_fff") & Path.GetExtension(RutaLocal(ruta))
            CopiarArchivo(ruta, copia)
            If actualizar_hora Then
                hora_backup = Now
                numMove = 0
            End If
            If mostrar_mensaje Then MessageBox.Show("Se ha realizado una copia de seguridad en " & copia, "NORNEDOR")
            Return copia
        Catch ex As Exception
            AddLog("modFileManager.BackupArchivo: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Keeps the budget as it was when opened, for Help - Recover (archivo_original).
    ''' </summary>
    Public Sub BackupArchivoOriginal(ByVal ruta As String)
        Try
            CrearCarpeta(directorio_copias_seguridad)
            archivo_original = directorio_copias_seguridad & "original_" & id_session & "_" & Now.Ticks & Path.GetExtension(RutaLocal(ruta))
            CopiarArchivo(ruta, archivo_original)
        Catch ex As Exception
            AddLog("modFileManager.BackupArchivoOriginal: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a file or folder with its associated program.
    ''' </summary>
    Public Sub EjecutarArchivo(ByVal ruta As String)
        Run_Explorer(RutaLocal(ruta), "", "")
    End Sub

    ''' <summary>
    ''' True when another program holds the file so that it cannot be opened for writing.
    ''' </summary>
    Public Function IsFileOpen(ByVal ruta As String) As Boolean
        Try
            Using fs As New FileStream(RutaLocal(ruta), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
            Return False
        Catch ex As IOException
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' MD5 of the file content as 32 lower-case hex digits; "" when it cannot be read.
    ''' </summary>
    Public Function GetMD5(ByVal ruta As String) As String
        Try
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create, fs As FileStream = File.OpenRead(RutaLocal(ruta))
                Return BitConverter.ToString(md5.ComputeHash(fs)).Replace("-", "").ToLower
            End Using
        Catch ex As Exception
            AddLog("modFileManager.GetMD5: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes ruta_imagen & ".thumb.jpg", at most 150 pixels on its longer side.
    ''' </summary>
    Public Sub CrearMiniatura(ByVal ruta_imagen As String)
        Try
            Using fs As FileStream = File.OpenRead(RutaLocal(ruta_imagen)), imagen As Image = Image.FromStream(fs)
                Dim escala As Double = Math.Min(1.0, 150.0 / Math.Max(imagen.Width, imagen.Height))
                Using miniatura As New Bitmap(Math.Max(1, CInt(imagen.Width * escala)), Math.Max(1, CInt(imagen.Height * escala)))
                    Using g As Graphics = Graphics.FromImage(miniatura)
                        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        g.DrawImage(imagen, 0, 0, miniatura.Width, miniatura.Height)
                    End Using
                    miniatura.Save(RutaLocal(ruta_imagen & ".thumb.jpg"), Imaging.ImageFormat.Jpeg)
                End Using
            End Using
        Catch ex As Exception
            AddLog("modFileManager.CrearMiniatura: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Frees the memory left by a long batch before the next one.
    ''' </summary>
    Public Sub ClearMemory()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

End Module
