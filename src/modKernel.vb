Imports Microsoft.Win32

Module modKernel
    ''' <summary>
    ''' Runs the start sequence in a fixed order: trial limit, OS detection, folders and temp
    ''' cleanup, trial expiry, licence and identity, placeholder files, number separators, default
    ''' settings, and last the window chosen by EvaluarArgumentos. Several failures end the process
    ''' outright with End. A serial that ClaveCorrecta rejects returns early to frmSerial, so
    ''' xp_pmt, null_pmt, the separators, the defaults and EvaluarArgumentos are all skipped in that
    ''' case.
    ''' </summary>
    Public Sub IniciarPrograma()
        Dim tope_prueba As DateTime
        Try
            Try
                ' CDate parses the fixed trial limit with the current culture's date order. If the
                ' parse throws, a beta build shows an error and ends. Any other build leaves
                ' tope_prueba at its default, and that value is read again only for beta builds.
                tope_prueba = CDate("30/04/2017")
            Catch ex As Exception
                If version_beta Then
                    tope_prueba = Now
                    MessageBox.Show("Error. Consulte al servicio técnico")
                    End
                End If
            End Try
            Try
                ' The first character of the version string is taken as the major number. For
                ' example, 5.1.2600 gives 5 and takes the XP branch, while 6.2.9200 gives 6, which
                ' sets windows_vista and, through the three-character test below, windows8 as
                ' well. OrElse means a non-NT platform enters the first branch without reaching
                ' the CInt call.
                If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse CInt(My.Computer.Info.OSVersion.Substring(0, 1)) > 5 Then
                    If My.Computer.Info.OSVersion.Substring(0, 3) = "6.2" Then
                        windows8 = True
                    End If
                    ' windows_vista is set for every version that enters this branch, including
                    ' the one that also set windows8.
                    windows_vista = True
                    ' The detected family is stored under CfgImp/soVersion. Any error in this
                    ' block only shows a message, and startup continues with the flags as they
                    ' were.
                    SaveSetting("NORNEDOR", "CfgImp", "soVersion", "WindowsVista")
                Else
                    windows_vista = False
                    SaveSetting("NORNEDOR", "CfgImp", "soVersion", "-WindowsXP")
                End If
            Catch ex As Exception
                MessageBox.Show("Error obteniendo la versión del sistema operativo")
            End Try


            ' id_session adds the year times 365, the day of the year and the current second.
            ' Starts in the same second of the same day get equal values, and so do some nearby
            ' pairs: day 10 at second 5 and day 11 at second 4 give the same sum.
            id_session = Now.Year * 365 + Now.DayOfYear + Now.Second
            ' Each working folder under the installation folder is created only when ExisteCarpeta
            ' reports it missing. Parents come before children, so Temp exists before its
            ' subfolders are checked.
            Dim carpeta As String = My.Application.Info.DirectoryPath & "\Presupuestos"
            If ExisteCarpeta(carpeta) = False Then CrearCarpeta(carpeta)
            carpeta = My.Application.Info.DirectoryPath & "\Bases"
            If ExisteCarpeta(carpeta) = False Then CrearCarpeta(carpeta)
            carpeta = My.Application.Info.DirectoryPath & "\Temp"
            If ExisteCarpeta(carpeta) = False Then CrearCarpeta(carpeta)
            carpeta = My.Application.Info.DirectoryPath & "\Temp\copias_seguridad"
            If ExisteCarpeta(carpeta) = False Then CrearCarpeta(carpeta)
            carpeta = My.Application.Info.DirectoryPath & "\Temp\listados"
            If ExisteCarpeta(carpeta) = False Then CrearCarpeta(carpeta)
            carpeta = My.Application.Info.DirectoryPath & "\Temp\logos"
            If ExisteCarpeta(carpeta) = False Then CrearCarpeta(carpeta)
            carpeta = My.Application.Info.DirectoryPath & "\Temp\presupuestos"
            ' Temp\presupuestos is either created now or, if it already exists, scanned for stale
            ' working copies.
            If ExisteCarpeta(carpeta) = False Then
                CrearCarpeta(carpeta)
            Else
                'Eliminamos archivos temporales de sesiones anteriores borrados sin control.
                Dim caducidadArchivosTemporales As Long = Now.Ticks - 2000000000000
                ' Only the top level is scanned. AbrirPresupuesto names each working copy ~tmp
                ' followed by Now.Ticks and the extension, so the text between ~tmp and the first
                ' dot is the copy's creation time in ticks.
                For Each arc In My.Computer.FileSystem.GetFiles(My.Application.Info.DirectoryPath & "\Temp\presupuestos", FileIO.SearchOption.SearchTopLevelOnly)
                    Dim nombre As String = My.Computer.FileSystem.GetFileInfo(arc).Name
                    If nombre.StartsWith("~tmp") Then
                        ' For a file named ~tmp12345.pm7, the two Substring calls leave 12345,
                        ' which is compared with the cutoff below.
                        Dim fecha As String = nombre.Substring(4)
                        fecha = fecha.Substring(0, fecha.IndexOf("."))
                        Try
                            ' If the middle part is not a number, CLng throws and the empty
                            ' handler skips the file. Deletion is permanent and bypasses the
                            ' recycle bin; only errors would show a dialog.
                            If CLng(fecha) < caducidadArchivosTemporales Then My.Computer.FileSystem.DeleteFile(arc, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                        Catch ex As Exception

                        End Try

                    End If
                Next
            End If

            If version_estudiantes Then
            End If

            If version_beta Then
                ' The process ends once the current time is past the trial limit parsed at the top
                ' of the method.
                If DateTime.Compare(Now, tope_prueba) > 0 Then
                    MessageBox.Show("Está utilizando una versión beta de " & version_parcial & vbCrLf & _
                                    "El periodo de prueba de esta versión ha finalizado. " & vbCrLf & _
                                    "Puede adquirir la versión completa en www.tienda-presupuestos.example " & vbCrLf & _
                                    "Consulte al servicio técnico de NORNEDOR en el 900 000 000", _
                                    "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End
                End If
            End If
            ' Every non-student start rewrites verXLS to 95, replacing any stored value.
            If version_estudiantes = False Then SaveSetting("NORNEDOR", "CfgUser", "verXLS", "95")
            ' Serial, identity and access checks run only for the full edition. Beta, student and
            ' developer builds go straight to the placeholder files.
            If version_beta = False And version_estudiantes = False And version_desarrolladores = False Then
                Dim serial As String = GetSetting("NORNEDOR", "CfgUser", "v9Key", "")
                ' A rejected serial shows the registration form and returns. frmSerial is then the
                ' only window this method opens, and none of the later steps run.
                If ClaveCorrecta(serial) = False Then
                    'Mostramos ventana de alta en el sistema.
                    frmSerial.Show()
                    Return
                End If
                Try

                    Try
                        ' Registry.GetValue returns Nothing when the Identities key is missing,
                        ' and calling ToString on it throws. The handler then uses a uid from the
                        ' program's own settings; on first use that uid is the current tick count,
                        ' and it is saved so later starts reuse the same value.
                        userId = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Identities", "Default User ID", "").ToString
                    Catch ex As Exception
                        userId = GetSetting("NORNEDOR", "Settings", "uid", DateTime.Now.Ticks.ToString)
                        SaveSetting("NORNEDOR", "Settings", "uid", userId)
                    End Try

                    ' The identity is compared with one fixed value. A match turns on super-user
                    ' mode and points backups to a fixed absolute folder.
                    isTryUser = (userId = "<try-user-id>")

                    If isTryUser = True Then
                        version_super_usuario = True
                        directorio_copias_seguridad = "D:\DALRODEX.Presupuestos\Temp\copias_seguridad\"
                    End If
                    ' GetAcceso returns a status text, and two values end the process. QUOTE_EXC
                    ' clears the stored serial before ending; EXEC_SIM ends without changing it.
                    ' Any other value lets startup continue.
                    Dim acceso As String = GetAcceso()
                    If acceso = "QUOTE_EXC" Then
                        SaveSetting("NORNEDOR", "CfgUser", "v9Key", "")
                        MessageBox.Show("Ha excedido el número de instalaciones permitidas." & vbCrLf & "Consulte con nuestro servicio técnico (900000000)")
                        SaveSetting("NORNEDOR", "CfgUser", "v9Key", "")
                        End
                    End If
                    If acceso = "EXEC_SIM" Then
                        MessageBox.Show("Ha excedido el número de ejecuciones simultáneas permitidas." & vbCrLf & "Consulte con nuestro servicio técnico (900000000)")
                        End
                    End If
                    If acceso = "Ok.2017" Or acceso = "|Ok|.2017" Or acceso = "New.2017" Then
                    End If
                Catch ex As Exception
                    MessageBox.Show("Exception: " & ex.Message)
                    End
                End Try

            End If

            Try
                ' EvaluarArgumentos runs only at the end of this method, so this choice sees
                ' version_desarrolladores as it stood before the command line was read. Both
                ' constructor arguments get the same path; elsewhere the first is the file worked
                ' on and the second the original it stands for.
                If version_desarrolladores Then
                    xp_pmt = New clsPMTv8(My.Application.Info.DirectoryPath & "\Temp\xpVD.tdb", My.Application.Info.DirectoryPath & "\Temp\xpVD.tdb")
                Else
                    xp_pmt = New clsPMTv8(My.Application.Info.DirectoryPath & "\Temp\xp.pm7", My.Application.Info.DirectoryPath & "\Temp\xp.pm7")
                End If
                ' null_pmt is marked as a price base. Other methods open db_pmt on its
                ' rutaOriginal whenever no real source base can be found.
                null_pmt = New clsPMTv8(My.Application.Info.DirectoryPath & "\Temp\db_null.pm7", My.Application.Info.DirectoryPath & "\Temp\db_null.pm7")
                null_pmt.SetBasePrecios(True)
            Catch ex As Exception
                MessageBox.Show("Error iniciando los archivos temporales base")
            End Try
            Try
                ' The separators come from the user's regional settings. If reading them fails,
                ' the fallback is a comma for decimals and a point for thousands, and the user is
                ' told.
                simbolo_decimal = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                separador_miles = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
            Catch ex As Exception
                simbolo_decimal = ","
                separador_miles = "."
                MessageBox.Show("Error en el acceso a la configuración regional.")
            End Try

            ' Default values are written for missing settings before any window reads them.
            CargarConfiguracionGeneral()

            ' Only the first argument is passed on. The /w case reads the second argument itself
            ' from CommandLineArgs.
            If My.Application.CommandLineArgs.Count > 0 Then
                EvaluarArgumentos(My.Application.CommandLineArgs.Item(0))
            Else
                EvaluarArgumentos("")
            End If
        Catch ex As Exception
            ' Any other failure is logged together with the inner exception text, and the default
            ' window is still shown so the program opens.
            AddLog("modKernel.IniciarPrograma(" & If(ex.InnerException Is Nothing, "", ex.InnerException.ToString) & "):" & ex.Message)
            EvaluarArgumentos("")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the first command-line argument to a window and an optional action. Three fixed
    ''' arguments are tested first and return at once: the first turns on developer mode and opens
    ''' frmMain, the second turns on super-user mode and opens frmStart, and the third opens
    ''' frmStart. Everything else goes through the Select, whose Case Else treats the argument as a
    ''' file path. Errors are only logged.
    ''' </summary>
    Public Sub EvaluarArgumentos(ByVal argumento1 As String)
        Try
            If argumento1 = "<developer-argument>" Then
                version_desarrolladores = True
                frmMain.Show()
                Return

            ElseIf argumento1 = "<superuser-argument>" Then
                version_super_usuario = True
                frmStart.Show()
                Return

            ElseIf argumento1 = "<start-argument>" Then
                frmStart.Show()
                Return
            End If
            Select Case argumento1
                Case ""
                    ' With no argument, the start menu appears unless showMenuInicial holds
                    ' something other than SI. When the key is unset the value read is SI, so the
                    ' start menu shows.
                    If GetSetting("NORNEDOR", "CfgUser", "showMenuInicial", "SI") = "SI" Then
                        frmStart.Show()
                    Else
                        frmMain.Show()

                    End If
                Case "/a"
                    frmMain.Show()
                    AbrirPresupuesto("")
                Case "/b"
                    frmMain.Show()
                    ImportarPresupuestoBC3("")
                Case "/d"
                    frmMain.Show()
                    EditarBaseFuente()
                Case "/m"
                    frmMain.Show()
                    NuevoPresupuestoClasico()
                Case "/o"
                    frmMain.Show()
                    NuevaBasePrecios()
                Case "/s"
                    frmMain.Show()
                    frmInitAuto.Show()
                ' /w is the form AbrirArchivoReciente uses to start a second process, with the
                ' quoted path as the next argument. Developer mode is switched off first so
                ' AbrirPresupuesto accepts budget extensions rather than only .tdb. Without a
                ' second argument, Item(1) throws and the error is only logged, leaving frmMain
                ' open.
                Case "/w"
                    frmMain.Show()
                    version_desarrolladores = False
                    AbrirPresupuesto(My.Application.CommandLineArgs.Item(1))
                Case "/z"
                    frmMain.Show()
                Case Else
                    frmMain.Show()
                    ' A bare path is opened after double quotes are removed, so
                    ' "C:\obras\casa.pm7" becomes C:\obras\casa.pm7.
                    AbrirPresupuesto(argumento1.Replace(Chr(34), ""))
            End Select
        Catch ex As Exception
            AddLog("modKernel.EvaluarArgumentos: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens an entry of the recent-files list. If a budget grid is already open, the file goes to
    ''' a new instance of the program, started minimised with /w and not waited for, so each process
    ''' holds one budget. Otherwise the file opens in this process. A position outside
    ''' archivos_recientes throws, since nothing here catches it.
    ''' </summary>
    Public Sub AbrirArchivoReciente(ByVal posicion As Integer)
        ' Pending window messages are processed before the list is read or another process is
        ' started.
        My.Application.DoEvents()
        Dim ruta As String = archivos_recientes(posicion)
        If isOpen("frmGrid1") = True Then
            Shell(Application.ExecutablePath & " /w " & Chr(34) & ruta & Chr(34), AppWinStyle.MinimizedFocus, False)
        Else
            AbrirPresupuesto(ruta)
        End If
    End Sub

    ''' <summary>
    ''' Chooses and opens db_pmt, the source price base, from the stored path and reconciles it with
    ''' the base shipped with the program: VER_PREOC.pm7 in Bases, seeded from the .vo file in Temp
    ''' when missing. The stored program version is read before it is overwritten. A stored value of
    ''' - marks the first run; any other value that differs from the current version marks an
    ''' update, and only then is the user asked about switching to the shipped base. When no base
    ''' file exists at all, db_pmt falls back to the empty null_pmt file and the controls that show
    ''' the base are disabled.
    ''' </summary>
    Public Sub LeerBaseFuente()
        Try
            ' The old value must be read before the SaveSetting below replaces it, because the
            ' later ValorVersion comparison depends on it.
            Dim version As String = GetSetting("NORNEDOR", "CfgUser", "version", "-")
            Dim versionActual As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
            SaveSetting("NORNEDOR", "CfgUser", "version", versionActual)
            ' The student edition uses its own key, RBFv7Demo. A stored path that no longer exists
            ' is replaced by the shipped base for this session only, without saving the
            ' replacement.
            If version_estudiantes Then
                Dim db_fuente As String = GetSetting("NORNEDOR", "CfgUser", "RBFv7Demo", "")
                If db_fuente = "" Then
                    db_fuente = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                    SaveSetting("NORNEDOR", "CfgUser", "RBFv7Demo", db_fuente)
                End If
                If ExisteArchivo(db_fuente) = False Then db_fuente = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                db_pmt = New clsPMTv8(db_fuente, db_fuente)
                Return
            End If
            Dim ruta As String = GetSetting("NORNEDOR", "CfgUser", "RBFv7", "")
            ' An empty path or a first run makes the shipped base the source and saves it as
            ' RBFv7, copying it from Temp if it is absent. The keys left by older installations
            ' are checked afterwards.
            If ruta = "" Or version = "-" Then

                ruta = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                SaveSetting("NORNEDOR", "CfgUser", "RBFv7", ruta)
                If ExisteArchivo(ruta) = False Then
                    Dim rutaTemp As String = My.Application.Info.DirectoryPath & "\Temp\" & VER_PREOC & ".vo"
                    If ExisteArchivo(rutaTemp) Then
                        CopiarArchivo(rutaTemp, ruta)
                    End If
                End If

                ' Without any base file, db_pmt is opened on the empty null_pmt file so later code
                ' still has a base object. The two toolbar buttons and the menu entry stay
                ' disabled until CambiarBaseFuente enables them again.
                If ExisteArchivo(ruta) = False Then
                    db_pmt = New clsPMTv8(null_pmt.rutaOriginal, null_pmt.rutaOriginal)
                    db_pmt.SetBasePrecios(True)
                    With frmMain
                        .tsbBase.Enabled = False
                        .tsbBase.Text = ""
                        .tsbBase.ToolTipText = ""
                        .tsbBase2.Enabled = False
                        .tsbBase2.Text = ""
                        .tsbBase2.ToolTipText = ""
                        .mnuViewBaseFuente.Enabled = False
                    End With
                    MessageBox.Show("No se encuentra la base de precios. Consulte al servicio técnico.")
                    Return
                Else
                    ' The shipped base is opened before the keys left by older installations are
                    ' examined.
                    db_pmt = New clsPMTv8(ruta, ruta)
                    ' RutaBaseFuente comes from an older installation. If it is set, the base it
                    ' names is opened separately so its user concepts can be offered.
                    ruta = GetSetting("NORNEDOR", "CfgUser", "RutaBaseFuente", "")
                    'Si ha migrado desde una versión de NORNEDOR 6 anterior.
                    If ruta <> "" Then
                        Dim db_pmt_anterior As New clsPMTv8(ruta, ruta)
                        ruta = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                        db_pmt = New clsPMTv8(ruta, ruta)
                        SaveSetting("NORNEDOR", "CfgUser", "RBFv7", ruta)
                        ' User concepts sit under the concept with code N whose short text is one
                        ' of the two marker texts. With confRecuperarNPA set to SI they are sent
                        ' without asking; otherwise the user is asked.
                        If db_pmt_anterior.ExisteConcepto("N") Then
                            Dim detN As clsConcepto = db_pmt_anterior.Concepto("N")
                            Dim textocortoN As String = detN.GetDataTextoCorto
                            If textocortoN = "NUEVOS CONCEPTOS" Or textocortoN = "NUEVAS PARTIDAS" Then
                                Dim respuesta As DialogResult
                                If GetSetting("NORNEDOR", "CfgUser", "confRecuperarNPA", "") = "SI" Then
                                    db_pmt_anterior.EnviarNuevosConceptos_a_BaseFuente()
                                Else
                                    respuesta = MessageBox.Show("¿Desea enviar a la nueva base las partidas creadas por el usuario en la base anterior?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                    If respuesta = DialogResult.Yes Then
                                        db_pmt_anterior.EnviarNuevosConceptos_a_BaseFuente()
                                    End If
                                End If
                            End If
                        End If

                        ' The previous base is closed and the method returns, so the RutaBase
                        ' check below does not run in the same start.
                        db_pmt_anterior.Cerrar()
                        Return
                    End If

                    'Recuperamos de partidas de la antigua base
                    ruta = GetSetting("NORNEDOR", "CfgUser", "RutaBase", "")

                    ' RutaBase names a base in the older Partidas layout.
                    ' RecuperarNuevosConceptos_BaseAnterior handles it through the xp_pmt scratch
                    ' file.
                    If ruta <> "" Then
                        RecuperarNuevosConceptos_BaseAnterior(ruta)
                        Return
                    End If

                End If
            Else

                ' If the stored base no longer exists, the shipped path replaces it. If it does
                ' exist, it is kept, but the shipped base is still copied from Temp when absent so
                ' it is available for the upgrade question below.
                If ExisteArchivo(ruta) = False Then
                    ruta = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                    Dim rutaTemp As String = My.Application.Info.DirectoryPath & "\Temp\" & VER_PREOC & ".vo"
                    If ExisteArchivo(rutaTemp) Then
                        CopiarArchivo(rutaTemp, ruta)
                    End If
                Else
                    Dim destino As String = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                    If ExisteArchivo(destino) = False Then
                        Dim rutaTemp As String = My.Application.Info.DirectoryPath & "\Temp\" & VER_PREOC & ".vo"
                        If ExisteArchivo(rutaTemp) Then
                            CopiarArchivo(rutaTemp, destino)
                        End If
                    End If
                End If
            End If
            ' A path that is still missing falls back to the shipped base, which is saved as RBFv7
            ' and announced to the user. If even that file is absent, the empty base is used with
            ' the base controls disabled.
            If ExisteArchivo(ruta) = False Then
                ruta = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                SaveSetting("NORNEDOR", "CfgUser", "RBFv7", ruta)
                If ExisteArchivo(ruta) = False Then
                    db_pmt = New clsPMTv8(null_pmt.rutaOriginal, null_pmt.rutaOriginal)
                    db_pmt.SetBasePrecios(True)
                    With frmMain
                        .tsbBase.Enabled = False
                        .tsbBase.Text = ""
                        .tsbBase.ToolTipText = ""
                        .tsbBase2.Enabled = False
                        .tsbBase2.Text = ""
                        .tsbBase2.ToolTipText = ""
                        .mnuViewBaseFuente.Enabled = False
                    End With
                    MessageBox.Show("No se encuentra la base de precios. Consulte al servicio técnico.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    db_pmt = New clsPMTv8(ruta, ruta)
                    MessageBox.Show("Se ha configurado " & VER_PREOC & " como base fuente.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' The stored base exists, so it becomes db_pmt, and the remaining checks decide
                ' whether to offer the shipped base.
                db_pmt = New clsPMTv8(ruta, ruta)
                ' The question is asked only on the first start after the stored version changes.
                ' With an unchanged version the method returns here, keeping the stored base open.
                If ValorVersion(version) = ValorVersion(versionActual) Then
                    Return
                End If
                ' No question is asked when the open base already has the shipped file's name
                ' according to nombrePMT.
                If db_pmt.nombrePMT = VER_PREOC & ".pm7" Then
                    Return
                End If
                ' The shipped base is copied from Temp when missing, so accepting the offer below
                ' has a file to open.
                Dim destino As String = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                If ExisteArchivo(destino) = False Then
                    Dim rutaTemp As String = My.Application.Info.DirectoryPath & "\Temp\" & VER_PREOC & ".vo"
                    If ExisteArchivo(rutaTemp) Then
                        CopiarArchivo(rutaTemp, destino)
                    End If
                End If
                Dim tituloActual As String = db_pmt.titulo
                Dim msg As String = "Esta versión de NORNEDOR incorpora " & VER_PREOC & vbCrLf & _
                     "Si desea configurarla como nueva base de precios pulse 'Aceptar'" & vbCrLf & _
                     "Si desea mantener la base anterior ( " & tituloActual & " ) pulse 'Cancelar'"
                Dim r As DialogResult = MessageBox.Show(msg, "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                ' OK closes the current db_pmt and reopens the same file separately as the
                ' previous base. db_pmt then moves to the shipped file, which is saved as RBFv7,
                ' and the previous base's N concepts are offered as above. Cancel keeps the stored
                ' base.
                If r = DialogResult.OK Then
                    db_pmt.Cerrar()
                    Dim db_pmt_anterior As New clsPMTv8(ruta, ruta)
                    ruta = My.Application.Info.DirectoryPath & "\Bases\" & VER_PREOC & ".pm7"
                    db_pmt = New clsPMTv8(ruta, ruta)
                    SaveSetting("NORNEDOR", "CfgUser", "RBFv7", ruta)
                    If db_pmt_anterior.ExisteConcepto("N") Then
                        Dim detN As clsConcepto = db_pmt_anterior.Concepto("N")
                        Dim textocortoN As String = detN.GetDataTextoCorto
                        If textocortoN = "NUEVOS CONCEPTOS" Or textocortoN = "NUEVAS PARTIDAS" Then
                            Dim respuesta As DialogResult
                            If GetSetting("NORNEDOR", "CfgUser", "confRecuperarNPA", "") = "SI" Then
                                db_pmt_anterior.EnviarNuevosConceptos_a_BaseFuente()
                            Else
                                respuesta = MessageBox.Show("¿Desea enviar a la nueva base las partidas creadas por el usuario en la base anterior?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If respuesta = DialogResult.Yes Then
                                    db_pmt_anterior.EnviarNuevosConceptos_a_BaseFuente()
                                End If
                            End If
                        End If
                    End If
                    db_pmt_anterior.Cerrar()
                End If
            End If

        Catch ex As Exception
            ' Any failure is logged and reported. db_pmt stays as it was last assigned.
            AddLog("modKernel.LeerBaseFuente: " & ex.Message)
            MessageBox.Show("No se pudo leer correctamente la base fuente. Consulte al servicio técnico.")
        End Try
    End Sub
    ''' <summary>
    ''' Asks for a file name, creates an empty budget there and opens it with AbrirPresupuesto. In
    ''' developer mode the file is a .tdb under Bases. Otherwise it is a .pm7 under Presupuestos, or
    ''' under the last used folder when confUltimoDir is SI. An existing file is backed up and
    ''' deleted only after the user confirms, and creation stops if the delete did not remove it.
    ''' </summary>
    Public Sub NuevoPresupuestoClasico()
        Try
            With frmMain.sfdGuardar
                .Title = "Escriba el nombre del nuevo presupuesto..."
                Dim extension As String
                If version_desarrolladores Then
                    .Filter = "Bases automáticos NORNEDOR (*.tdb)|*.tdb"
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                        .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDirDes", "")
                    Else
                        .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
                    End If
                    extension = ".tdb"
                Else
                    .Filter = "Presupuestos de NORNEDOR v7(*.pm7)|*.pm7"
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                        .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
                    Else
                        .InitialDirectory = My.Application.Info.DirectoryPath & "\Presupuestos\"
                    End If
                    extension = ".pm7"
                End If

                ' Budget numbering: when confNumeroPresupuesto holds a value n, the proposed name
                ' is [n]. The counter is then advanced from whatever bracketed number the final
                ' name carries.
                If GetSetting("NORNEDOR", "CfgUser", "confNumeroPresupuesto", "") <> "" Then
                    .FileName = "[" & GetSetting("NORNEDOR", "CfgUser", "confNumeroPresupuesto", "") & "]"
                Else
                    .FileName = ""
                End If

                ' Cancel or an empty name leaves everything untouched, including the number
                ' counter.
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .FileName = "" Then Return
                ' The extension test ignores case, so casa.PM7 is kept as typed while casa becomes
                ' casa.pm7.
                If .FileName.ToLower.EndsWith(extension) = False Then .FileName = .FileName & extension


                If ExisteArchivo(.FileName) Then
                    If MessageBox.Show("PRECAUCIÓN:" & vbCrLf & _
                            "   Va a sobreescribir un presupuesto existente por otro vacío." & vbCrLf & _
                            vbTab & vbTab & "¿Desea continuar?", "NORNEDOR", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Return
                    ' The backup is taken before the delete so the overwritten file can be
                    ' recovered. Checking existence after EliminarArchivo catches a delete that
                    ' did not take effect, such as on a file held open elsewhere.
                    BackupArchivo(System.IO.Path.GetFileNameWithoutExtension(.FileName), .FileName, False, True)
                    EliminarArchivo(.FileName)
                    If ExisteArchivo(.FileName) Then
                        MessageBox.Show("No se pudo crear el nuevo presupuesto.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                End If
                ' The number is the text between the first [ in the full path and the next ]. For
                ' example, C:\obras\[41] Casa.pm7 gives 41 and stores 42 as the next number, while
                ' [A] is not numeric and leaves the counter alone. A [ in a folder name is found
                ' first, because the search runs over the whole path.
                If .FileName.Contains("[") And .FileName.Contains("]") Then
                    Dim numero As String = .FileName.Substring(.FileName.IndexOf("[") + 1)
                    numero = numero.Substring(0, numero.IndexOf("]"))
                    If IsNumeric(numero) Then
                        SaveSetting("NORNEDOR", "CfgUser", "confNumeroPresupuesto", CDbl(numero) + 1)
                    End If
                End If

                ' For one specific stored key, a prepared empty file is copied from Temp;
                ' otherwise a clsPMTv8 is opened on the new path and closed at once. Either way
                ' the file has to exist afterwards, because AbrirPresupuesto rejects a path that
                ' does not exist.
                If GetSetting("NORNEDOR", "CfgUser", "v9Key", "") = "<license-key>" Then
                    CopiarArchivo(My.Application.Info.DirectoryPath & "\Temp\new.pm7", .FileName)
                Else
                    pmt = New clsPMTv8(.FileName, .FileName)
                    pmt.Cerrar()
                End If

                ' AbrirPresupuesto replaces pmt with the new file, as opened under the current
                ' guardarLive setting.
                AbrirPresupuesto(.FileName)
            End With

        Catch ex As Exception
            AddLog("modKernel.NuevoPresupuestoClasico: " & ex.Message)
            MessageBox.Show("Error al crear el presupuesto, compruebe que el destino tenga espacio libre.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as NuevoPresupuestoClasico, but with no numbering and with Bases as
    ''' the default folder in both modes. The new file is marked as a price base with SetBasePrecios
    ''' before it is closed and opened.
    ''' </summary>
    Public Sub NuevaBasePrecios()
        Try
            With frmMain.sfdGuardar
                .Title = "Escriba el nombre del nuevo proyecto..."
                Dim extension As String
                If version_desarrolladores Then
                    .Filter = "Bases automáticos NORNEDOR (*.tdb)|*.tdb"
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                        .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDirDes", "")
                    Else
                        .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
                    End If
                    extension = ".tdb"
                Else
                    .Filter = "Proyectos de NORNEDOR v7(*.pm7)|*.pm7"
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                        .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
                    Else
                        .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
                    End If
                    extension = ".pm7"
                End If
                .FileName = ""

                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .FileName = "" Then Return
                If .FileName.ToLower.EndsWith(extension) = False Then .FileName = .FileName & extension
                ' The overwrite rule is the same as for budgets: confirm, back up, delete, and
                ' give up if the file is still there.
                If ExisteArchivo(.FileName) Then
                    If MessageBox.Show("PRECAUCIÓN:" & vbCrLf & _
                            "   Va a sobreescribir una base existente por otra vacía." & vbCrLf & _
                            vbTab & vbTab & "¿Desea continuar?", "NORNEDOR", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Return
                    BackupArchivo(System.IO.Path.GetFileNameWithoutExtension(.FileName), .FileName, False, True)
                    EliminarArchivo(.FileName)
                    If ExisteArchivo(.FileName) Then
                        MessageBox.Show("No se pudo crear la nueva base.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                End If
                pmt = New clsPMTv8(.FileName, .FileName)
                pmt.SetBasePrecios(True)

                pmt.Cerrar()
                AbrirPresupuesto(.FileName)
            End With
        Catch ex As Exception
            AddLog("modKernel.NuevoPresupuestoClasico: " & ex.Message)
            MessageBox.Show("Error al crear la base, compruebe que el destino tenga espacio libre.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Builds concepts from a folder tree of images. With recatalogar False, it first creates,
    ''' marks and opens a new catalogue file, then catalogues the chosen folder under Concepto(0).
    ''' With True, it works on the open budget: under the concept selected in the grid, or under
    ''' Concepto(0) when that row has no known code. For a concept with subchapters, each top-level
    ''' subfolder is matched to a direct child by short text or info, or a new child chapter is
    ''' created, and that child then takes in the folder's contents.
    ''' </summary>
    Public Sub CatalogarDirectorioImagenes(ByVal recatalogar As Boolean)
        If recatalogar = False Then

            With frmMain.sfdGuardar
                .Title = "Escriba el nombre del nuevo catálogo..."
                .Filter = "Catálogos de NORNEDOR (*.pm7)|*.pm7"
                Dim extension As String = ".pm7"

                .FileName = ""
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .FileName = "" Then Return

                If .FileName.ToLower.EndsWith(extension) = False Then .FileName = .FileName & extension
                If ExisteArchivo(.FileName) Then
                    If MessageBox.Show("PRECAUCIÓN:" & vbCrLf & _
                            "   Va a sobreescribir un archivo existente por otro vacío." & vbCrLf & _
                            vbTab & vbTab & "¿Desea continuar?", "NORNEDOR", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return
                    BackupArchivo(System.IO.Path.GetFileNameWithoutExtension(.FileName), .FileName, False, True)
                    EliminarArchivo(.FileName)
                    If ExisteArchivo(.FileName) Then
                        MessageBox.Show("No se pudo crear el nuevo catálogo.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                End If
                ' The same create-and-open steps as NuevaBasePrecios, so pmt is the new catalogue
                ' when the folder dialog below opens.
                pmt = New clsPMTv8(.FileName, .FileName)
                pmt.SetBasePrecios(True)
                pmt.Cerrar()
                AbrirPresupuesto(.FileName)
            End With


            With frmMain.fbdDestino
                .Description = "Seleccione la carpeta a catalogar"
                ' The folder dialog starts at pmt.rutaDirectorio of the file just opened.
                .SelectedPath = pmt.rutaDirectorio
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .SelectedPath = "" Then Return
                Dim rutaImagenCapitulo As String = .SelectedPath
                frmGrid1.Show()
                frmMain.ActivarBarraProgreso()
                ' Concepto(0) takes in the whole chosen folder as a first cataloguing, with False.
                pmt.Concepto(0).AgregarDirectorioImagenes(rutaImagenCapitulo, recatalogar)
                frmMain.DesactivarBarraProgreso()
            End With

        Else

            ' The code in the selected grid row counts only if pmt knows it. Otherwise the whole
            ' folder goes to Concepto(0).
            Dim codigo As String = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")
            If codigo <> "" Then
                If pmt.ExisteConcepto(codigo) = False Then codigo = ""
            End If
            With frmMain.fbdDestino
                If codigo = "" Then
                    .Description = "Seleccione la carpeta a catalogar"
                Else
                    .Description = "Seleccione la carpeta a recatalogar del concepto " & codigo
                End If

                .SelectedPath = pmt.rutaDirectorio
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .SelectedPath = "" Then Return
                Dim rutaImagenCapitulo As String = .SelectedPath
                frmGrid1.Show()
                frmMain.ActivarBarraProgreso()
                If codigo = "" Then

                    pmt.Concepto(0).AgregarDirectorioImagenes(rutaImagenCapitulo, recatalogar)
                Else
                    Dim ult_cap As clsConcepto = Nothing
                    Dim cap As clsConcepto
                    cap = pmt.Concepto(codigo)
                    Dim idx_padre As Long = cap.GetDataLong("idx")
                    Dim descomposicion_cap As clsDescomposicion = cap.Descomposicion
                    Dim numero_hijos As Integer = descomposicion_cap.numeroHijos
                    ' Only a concept flagged as containing subchapters gets one child per
                    ' subfolder. Any other concept receives the whole folder itself.
                    If cap.contieneSubcapitulos Then

                        ' The subfolder list is read once for the progress total and again for the
                        ' loop.
                        Dim res As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(rutaImagenCapitulo, FileIO.SearchOption.SearchTopLevelOnly)

                        frmMain.IniciarBarraProgreso(res.Count)
                        Dim contador As Integer = 0
                        For Each ruta As String In My.Computer.FileSystem.GetDirectories(rutaImagenCapitulo, FileIO.SearchOption.SearchTopLevelOnly)
                            contador = contador + 1
                            frmMain.AsignarPorcentajeProgreso(contador)
                            frmMain.txtInfo.Visible = True
                            Dim subcapitulo As String = My.Computer.FileSystem.GetDirectoryInfo(ruta).Name
                            My.Application.DoEvents()
                            Dim encontrado As Boolean = False
                            ' OleDb binds ? parameters by position, so the two AddWithValue calls
                            ' must stay in this order; their names are only labels.
                            Dim sql As String = "SELECT idx FROM Conceptos WHERE [textocorto]=? OR [info]=?"

                            Dim cmd As New OleDb.OleDbCommand(sql, pmt.cnn)
                            cmd.Parameters.AddWithValue("@textocorto", subcapitulo)
                            cmd.Parameters.AddWithValue("@info", subcapitulo)
                            Dim da As New OleDb.OleDbDataAdapter(cmd)
                            Dim ds As New DataSet
                            da.Fill(ds, "Conceptos")
                            Dim dv As New DataView(ds.Tables("Conceptos"))
                            Dim contador1 As Integer = 0
                            Dim sale As Boolean = False
                            ' The decomposition is read again on each pass, because the previous
                            ' pass may have added a child and cleared the Conceptos and
                            ' Descomposiciones data sets.
                            descomposicion_cap = pmt.Concepto(codigo).Descomposicion
                            Dim idx As Long
                            Dim hijo As Long
                            ' A folder name can match several concepts. Only one that appears as
                            ' hijo in cap's decomposition, a direct child, is used, and the search
                            ' stops at the first such match. Exit For leaves only the inner loop;
                            ' sale ends the outer one.
                            While contador1 < dv.Count And sale = False
                                idx = CLng(dv.Item(contador1).Item("idx"))
                                For i As Integer = 0 To (descomposicion_cap.numeroHijos - 1)
                                    hijo = CLng(descomposicion_cap.data_view.Item(i).Item("hijo"))
                                    If hijo = idx Then
                                        sale = True
                                        encontrado = True
                                        ult_cap = pmt.Concepto(idx)
                                        Exit For
                                    End If
                                Next
                                contador1 = contador1 + 1
                            End While

                            ' With no matching child, a new chapter gets the first free two-digit
                            ' suffix: under code C03 with C0301 taken, it becomes C0302. Under
                            ' code 0 the prefix is FP, and the short text drops the folder name up
                            ' to its first space, so 03 Fachadas becomes Fachadas. A name with no
                            ' space is kept whole, because IndexOf gives -1 and -1 + 1 is 0.
                            If encontrado = False Then
                                Dim num_cap As Integer = 1
                                Dim codigo_capitulo As String
                                Dim textocorto_capitulo As String
                                If codigo = "0" Then
                                    codigo_capitulo = "FP" & Format(num_cap, "00")
                                    While pmt.ExisteConcepto(codigo_capitulo)
                                        num_cap = num_cap + 1
                                        codigo_capitulo = "FP" & Format(num_cap, "00")
                                    End While
                                    textocorto_capitulo = subcapitulo.Substring(subcapitulo.IndexOf(" ") + 1).Trim
                                Else
                                    codigo_capitulo = codigo & Format(num_cap, "00")
                                    While pmt.ExisteConcepto(codigo_capitulo)
                                        num_cap = num_cap + 1
                                        codigo_capitulo = codigo & Format(num_cap, "00")
                                    End While
                                    textocorto_capitulo = subcapitulo
                                End If
                                idx = pmt.CrearNuevoConcepto()
                                ult_cap = pmt.Concepto(idx)
                                ult_cap.SetDataString("codigo", codigo_capitulo)
                                ult_cap.SetDataString("textocorto", textocorto_capitulo)
                                ' tags keeps the folder name as it was found.
                                ' SincronizarDirectorioImagenes later searches this column and
                                ' compares it with the short text.
                                ult_cap.SetDataString("tags", subcapitulo)

                                ult_cap.SetDataString("esCap", True)
                                ' conSC is set only when this folder has subfolders of its own.
                                If My.Computer.FileSystem.GetDirectoryInfo(ruta).GetDirectories.Length > 0 Then ult_cap.SetDataString("conSC", True)

                                ' The new chapter is appended after the existing children.
                                ' numero_hijos was counted before the loop and grows by one for
                                ' each chapter created, so positions continue without gaps.
                                pmt.CrearNuevaPartida(idx_padre, idx, numero_hijos + 1)
                                numero_hijos = numero_hijos + 1
                                ' This branch runs only when recatalogar is True, so the message
                                ' appears for every chapter created.
                                If recatalogar Then
                                    MessageBox.Show("Nuevo concepto: " & codigo_capitulo & " " & textocorto_capitulo, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                num_cap = num_cap + 1
                            End If
                            ' A matched child is recatalogued (True), while a new one is
                            ' catalogued from scratch (False).
                            ult_cap.AgregarDirectorioImagenes(ruta, encontrado)
                            ' Both tables are written and then cleared after each folder, so the
                            ' next pass reads fresh rows from the file.
                            pmt.UpdateDataSet("Conceptos")
                            pmt.UpdateDataSet("Descomposiciones")
                            pmt.ClearDataSet("Conceptos")
                            pmt.ClearDataSet("Descomposiciones")
                            My.Application.DoEvents()
                        Next
                    Else
                        pmt.Concepto(codigo).AgregarDirectorioImagenes(rutaImagenCapitulo, recatalogar)
                    End If
                End If
                frmMain.DesactivarBarraProgreso()
            End With

        End If
        ' The grid is refreshed at the current cell in both modes. The early Returns after a
        ' cancelled dialog skip this refresh.
        frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Brings a folder tree into step with the concepts of the open budget. With no known code
    ''' selected, or for a concept without subchapters, SincronizarCarpeta works on the whole chosen
    ''' folder. For a concept with subchapters, each top-level subfolder is matched to a direct
    ''' child by short text or tags. When that child's short text has changed since its folder was
    ''' named, the folder is renamed to code plus short text before the child syncs with it.
    ''' </summary>
    Public Sub SincronizarDirectorioImagenes()
        Dim subcapitulo As clsConcepto = Nothing
        Dim codigo_subcapitulo As String
        Dim concepto As clsConcepto

        Dim codigoCap As String = frmGrid1.FlexGrid.GetDataDisplay(frmGrid1.FlexGrid.Row, "codigo")
        If codigoCap <> "" Then
            If pmt.ExisteConcepto(codigoCap) = False Then codigoCap = ""
        End If
        Dim sql As String
        Dim cmd As OleDb.OleDbCommand
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim dv As DataView
        Dim encontrado As Boolean
        Dim idx_capitulo As Long
        Dim idx_subcapitulo As Long
        Dim ruta_hijo As String
        Dim contador As Integer
        Dim textoCorto As String
        Dim tags As String
        Dim numero_hijos As Integer

        With frmMain.fbdDestino
            If codigoCap = "" Then
                .Description = "Seleccione la carpeta a sincronizar"
            Else
                .Description = "Seleccione la carpeta a sincronizar con el concepto " & codigoCap
            End If
            .SelectedPath = pmt.rutaDirectorio
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If .SelectedPath = "" Then Exit Sub
            Dim rutaImagenCapitulo As String = .SelectedPath
            frmMain.ActivarBarraProgreso()

            If codigoCap = "" Then
                ' Concepto(0) handles the whole folder when the grid row has no known code.
                pmt.Concepto(0).SincronizarCarpeta(rutaImagenCapitulo)
            Else
                concepto = pmt.Concepto(codigoCap)
                idx_capitulo = concepto.GetDataLong("idx")
                Dim descomposicion As clsDescomposicion = concepto.Descomposicion
                numero_hijos = descomposicion.numeroHijos
                If concepto.contieneSubcapitulos Then
                    For Each ruta As String In My.Computer.FileSystem.GetDirectories(rutaImagenCapitulo, FileIO.SearchOption.SearchTopLevelOnly)
                        textoCorto = My.Computer.FileSystem.GetDirectoryInfo(ruta).Name
                        ruta_hijo = ruta
                        frmMain.txtInfo.Text = codigoCap & "." & textoCorto
                        My.Application.DoEvents()
                        encontrado = False
                        ' Unlike CatalogarDirectorioImagenes, this lookup uses the tags column,
                        ' which holds the folder name the chapter was created or last renamed
                        ' with.
                        sql = "SELECT idx FROM Conceptos WHERE [textocorto]=? OR [tags]=?"
                        cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
                        cmd.Parameters.AddWithValue("@textocorto", textoCorto)
                        cmd.Parameters.AddWithValue("@tags", textoCorto)
                        da = New OleDb.OleDbDataAdapter(cmd)
                        ds = New DataSet
                        da.Fill(ds, "Conceptos")
                        dv = New DataView(ds.Tables("Conceptos"))
                        contador = 0
                        Dim sale As Boolean = False
                        descomposicion = pmt.Concepto(codigoCap).Descomposicion
                        While contador < dv.Count And sale = False
                            ' idx_capitulo is reused here to hold each candidate idx, replacing
                            ' the chapter idx read before the loop.
                            idx_capitulo = CLng(dv.Item(contador).Item("idx"))
                            For i As Integer = 0 To (descomposicion.numeroHijos - 1)
                                idx_subcapitulo = CLng(descomposicion.data_view.Item(i).Item("hijo"))
                                If idx_subcapitulo = idx_capitulo Then
                                    sale = True
                                    encontrado = True
                                    subcapitulo = pmt.Concepto(idx_capitulo)
                                    ' The names are crossed here: tags receives the child's short
                                    ' text, and textoCorto receives its stored tags value.
                                    codigo_subcapitulo = subcapitulo.GetDataCodigo
                                    tags = subcapitulo.GetDataTextoCorto
                                    textoCorto = subcapitulo.GetDataString("tags")
                                    ' When the stored folder name differs from the current short
                                    ' text, the folder is renamed to code, a space and the short
                                    ' text: C0102 and Cubiertas give C0102 Cubiertas. ruta_hijo is
                                    ' set first, so the sync below uses the new path.
                                    If tags <> textoCorto Then
                                        Try
                                            tags = codigo_subcapitulo & " " & tags
                                            ruta_hijo = My.Computer.FileSystem.GetParentPath(ruta) & "\" & tags
                                            ' A change that affects only letter case is done as
                                            ' two renames through a name ending in aux. The second
                                            ' call finds the temporary folder as the old path plus
                                            ' aux, which on a case-insensitive file system names
                                            ' the same folder, because the old and new names
                                            ' differ only in case.
                                            If tags.ToLower = textoCorto.ToLower Then
                                                My.Computer.FileSystem.RenameDirectory(ruta, tags & "aux")
                                                My.Computer.FileSystem.RenameDirectory(ruta & "aux", tags)
                                            Else
                                                My.Computer.FileSystem.RenameDirectory(ruta, tags)
                                            End If
                                        Catch ex As Exception
                                            MessageBox.Show("Error al renombrar: " & ruta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End Try

                                        subcapitulo.SetDataString("tags", tags)
                                    End If
                                    Exit For
                                End If
                            Next
                            contador = contador + 1
                        End While
                        ' A subfolder with no matching child is reported, and the loop moves on to
                        ' the next one.
                        If encontrado = False Then
                            MessageBox.Show("Error buscando el directorio: " & vbCrLf & ruta, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            subcapitulo.SincronizarCarpeta(ruta_hijo)
                        End If

                        ' Only Conceptos is written and cleared after each folder.
                        pmt.UpdateDataSet("Conceptos")
                        pmt.ClearDataSet("Conceptos")
                    Next
                Else
                    pmt.Concepto(codigoCap).SincronizarCarpeta(rutaImagenCapitulo)
                End If
            End If
            frmMain.DesactivarBarraProgreso()
            MessageBox.Show("Sincronización completada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            My.Application.DoEvents()
        End With
    End Sub

    ''' <summary>
    ''' Opens a budget or base file as pmt and shows the grid. With an empty path the user picks a
    ''' file; a given path must already exist. The file then passes an extension check, an external
    ''' repair tool, a write test and format detection. Older formats are converted to .pm7 with a
    ''' backup of the original, and .pm7 files are compacted. A .cap file beside the budget, held
    ''' open without sharing for the whole session, marks it as in use, and a second opener works on
    ''' a numbered copy.
    ''' </summary>
    Public Sub AbrirPresupuesto(ByVal ruta_archivo As String)
        Dim carpeta As String = ""
        If ruta_archivo = "" Then
            With frmMain.ofdAbrir
                If version_desarrolladores Then
                    .Title = "Abrir base automático existente"
                    .Filter = "Bases automáticos NORNEDOR (*.tdb)|*.tdb"
                    carpeta = My.Application.Info.DirectoryPath & "\Bases\"
                    .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDirDes", carpeta)
                Else
                    .Title = "Abrir presupuesto existente"
                    ' The filter offers three groups of files; FilterIndex 1 selects the .pmt/.pm7
                    ' group.
                    .Filter = "Presupuestos (*.pmt, *.pm7)|*.pmt;*.pm7|Formato FIE-BDC (*.bc3)|*.bc3|Versiones anteriores (*.v6, *.v5, *.v3)|*.v6;*.v5;*.v3"
                    .FilterIndex = 1
                    Try
                        If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                            carpeta = My.Application.Info.DirectoryPath & "\Presupuestos\"
                            .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", carpeta)
                        Else
                            carpeta = My.Application.Info.DirectoryPath & "\Presupuestos\"
                            .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "dirDefecto", carpeta)
                        End If


                        ' Tests that the initial folder is writable by creating and deleting a
                        ' ~tmp file named with the current milliseconds. Any failure, including a
                        ' missing folder, falls back to the Presupuestos folder.
                        Dim archivo_prueba As String = .InitialDirectory & "\~tmp" & Now.TimeOfDay.Milliseconds & ".chk"
                        Dim sw As New IO.FileStream(archivo_prueba, IO.FileMode.Create, IO.FileAccess.Write)
                        sw.Close()
                        EliminarArchivo(archivo_prueba)

                    Catch ex As Exception
                        .InitialDirectory = carpeta
                    End Try
                End If

                .FileName = ""
                ' With CheckFileExists off, a typed name that does not exist is reported by the
                ' test below instead of by the dialog.
                .CheckFileExists = False

                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .FileName = "" Then Return
                If ExisteArchivo(.FileName) = False Then
                    MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                Dim carpetaElegida As String = (New IO.FileInfo(.FileName)).DirectoryName
                ' The comparison is exact text without a trailing backslash, so only the Bases
                ' folder itself triggers the warning, not its subfolders.
                If carpetaElegida = My.Application.Info.DirectoryPath & "\Bases" Then
                    MessageBox.Show("Precaución: puede modificar una base fuente", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                ' The chosen folder is saved as the last one used, under a separate key for
                ' developer mode.
                If version_desarrolladores Then
                    SaveSetting("NORNEDOR", "CfgUser", "ultimoDirDes", carpetaElegida)
                Else
                    SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", carpetaElegida)
                    ' The question appears only while confUltimoDir is NO, the default
                    ' CargarConfiguracionGeneral writes, and only for a folder other than
                    ' Presupuestos. A Yes stores SI, so the question is not asked again.
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "NO" Then
                        If carpetaElegida <> My.Application.Info.DirectoryPath & "\Presupuestos" Then
                            Dim respuesta As Boolean
                            respuesta = (MessageBox.Show("¿Desea que NORNEDOR recuerde donde abrió por última vez un presupuesto?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes)
                            If respuesta = True Then SaveSetting("NORNEDOR", "CfgUser", "confUltimoDir", "SI")
                        End If
                    End If
                End If
                ruta_archivo = .FileName
            End With
        Else
            If ExisteArchivo(ruta_archivo) = False Then
                MessageBox.Show("No se encuentra el archivo: " & ruta_archivo, "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return

            End If
        End If
        ' The extension decides the route. Developer mode accepts only .tdb. Otherwise .bc3 goes
        ' to the BC3 importer, and anything other than .pmt, .v6, .v5, .v3 or .pm7 is refused.
        ' Lower-casing makes the test case-insensitive.
        Dim extension_pmt As String = My.Computer.FileSystem.GetFileInfo(ruta_archivo).Extension.ToLower
        If version_desarrolladores Then
            If extension_pmt <> ".tdb" Then
                MessageBox.Show("Las obras tipo deben tener extensión .tdb", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        Else
            If extension_pmt = ".bc3" Then
                ImportarPresupuestoBC3(ruta_archivo)
                Return
            ElseIf extension_pmt <> ".pmt" And extension_pmt <> ".v6" And extension_pmt <> ".v5" And extension_pmt <> ".v3" And extension_pmt <> ".pm7" Then
                MessageBox.Show("El presupuesto no tiene la extensión apropiada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End If
        Try
            ' Runs the repair tool from Temp on the file and waits for it. The loop then polls
            ' every 500 ms until no process named AccessRepair is left. Any failure, such as the
            ' tool being absent, is ignored and opening continues.
            Dim res As Integer = Shell(Chr(34) & My.Application.Info.DirectoryPath & "\Temp\AccessRepair.exe" & Chr(34) & " " & Chr(34) & ruta_archivo & Chr(34), _
                                       AppWinStyle.NormalNoFocus, True)
            Dim nombreProceso() As Process = Process.GetProcessesByName("AccessRepair")
            While nombreProceso.Length > 0
                Threading.Thread.Sleep(500)
                nombreProceso = Process.GetProcessesByName("AccessRepair")
            End While
        Catch ex As Exception
        End Try

        Try
            ' This write test runs in the budget's own folder, where the .cap lock file and any
            ' renamed copies are created. An unwritable folder stops the open here with a message.
            Dim fich_chk As New IO.FileStream(ruta_archivo & ".chk", IO.FileMode.Create, IO.FileAccess.Write)
            fich_chk.Close()
            EliminarArchivo(ruta_archivo & ".chk")

        Catch ex As Exception
            MessageBox.Show("Error al abrir el archivo, asegurese de que puede escribir en la unidad correspondiente", _
                            "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        ' Formats v3 and v5 are converted into a new .pm7 beside the original, which is kept with
        ' an added .v3 or .v5: obra.pmt becomes obra.pmt.v3 plus obra.pm7. Opening such a backup
        ' directly, for example obra.pmt.v3, converts it into obra.pm7 without renaming anything.
        ' Replace with CompareMethod.Text ignores case, so OBRA.PMT matches too.
        Select Case versionPMT(ruta_archivo)
            Case 0
                MessageBox.Show("No se reconoce el formato del presupuesto. Consulte con el servicio técnico.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            Case PMTv3
                MessageBox.Show("El proyecto pertenece a una versión anterior de NORNEDOR." & vbCrLf & _
                                "A continuación se transformará al nuevo formato (pm7)," & vbCrLf & _
                                "guardando una copia con extensión .v3", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If ruta_archivo.ToLower.EndsWith(".pmt.v3") Then
                    ruta_archivo = Replace(ruta_archivo, ".pmt.v3", ".pm7", , , CompareMethod.Text)
                Else
                    If ExisteArchivo(ruta_archivo & ".v3") Then EliminarArchivo(ruta_archivo & ".v3")
                    Rename(ruta_archivo, Replace(ruta_archivo, ".pmt", ".pmt.v3", , , CompareMethod.Text))
                    ruta_archivo = Replace(ruta_archivo, ".pmt", ".pm7", , , CompareMethod.Text)
                End If
                ' Any existing obra.pm7 is deleted first, so clsPMTv8 is opened on a path with no
                ' file before the conversion runs.
                If ExisteArchivo(ruta_archivo) Then EliminarArchivo(ruta_archivo)
                pmt = New clsPMTv8(ruta_archivo, ruta_archivo)
                pmt.ConvertirPMTv3()
                pmt.Cerrar()
            Case PMTv5
                MessageBox.Show("El proyecto pertenece a una versión anterior de NORNEDOR." & vbCrLf & _
                                "A continuación se transformará al nuevo formato (pm7)," & vbCrLf & _
                                "guardando una copia con extensión .v5", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If ruta_archivo.ToLower.EndsWith(".pmt.v5") Then
                    ruta_archivo = Replace(ruta_archivo, ".pmt.v5", ".pm7", , , CompareMethod.Text)
                Else
                    If ExisteArchivo(ruta_archivo & ".v5") Then EliminarArchivo(ruta_archivo & ".v5")
                    Rename(ruta_archivo, Replace(ruta_archivo, ".pmt", ".pmt.v5", , , CompareMethod.Text))
                    ruta_archivo = Replace(ruta_archivo, ".pmt", ".pm7", , , CompareMethod.Text)
                End If
                If ExisteArchivo(ruta_archivo) Then EliminarArchivo(ruta_archivo)
                pmt = New clsPMTv8(ruta_archivo, ruta_archivo)
                pmt.ConvertirPMTv5()
                pmt.Cerrar()
            ' v6 gets no conversion call. After a .v6 copy is kept, the file is renamed to .pm7;
            ' when the .v6 backup itself was opened, that backup becomes the .pm7. In developer
            ' mode a v6 file is left as it is.
            Case PMTv6
                If version_desarrolladores Then
                Else
                    MessageBox.Show("El proyecto pertenece a una versión anterior de NORNEDOR." & vbCrLf & _
                                    "A continuación se transformará al nuevo formato (pm7)," & vbCrLf & _
                                    "guardando una copia con extensión .v6", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If ruta_archivo.ToLower.EndsWith(".pmt.v6") Then
                        If ExisteArchivo(Replace(ruta_archivo, ".pmt.v6", ".pm7", , , CompareMethod.Text)) Then EliminarArchivo(Replace(ruta_archivo, ".pmt.v6", ".pm7", , , CompareMethod.Text))
                        Rename(ruta_archivo, Replace(ruta_archivo, ".pmt.v6", ".pm7", , , CompareMethod.Text))
                        ruta_archivo = Replace(ruta_archivo, ".pmt.v6", ".pm7", , , CompareMethod.Text)
                    Else
                        If ExisteArchivo(ruta_archivo & ".v6") Then EliminarArchivo(ruta_archivo & ".v6")
                        CopiarArchivo(ruta_archivo, ruta_archivo & ".v6")
                        If ExisteArchivo(Replace(ruta_archivo, ".pmt", ".pm7", , , CompareMethod.Text)) Then EliminarArchivo(Replace(ruta_archivo, ".pmt", ".pm7", , , CompareMethod.Text))
                        Rename(ruta_archivo, Replace(ruta_archivo, ".pmt", ".pm7", , , CompareMethod.Text))
                    End If
                    ' In the .pmt.v6 case, ruta_archivo already ends in .pm7, so this Replace
                    ' changes nothing.
                    ruta_archivo = Replace(ruta_archivo, ".pmt", ".pm7", , , CompareMethod.Text)
                    pmt = New clsPMTv8(ruta_archivo, ruta_archivo)
                    pmt.Cerrar()
                End If
            Case PMTv7
                'Sin conversión
                frmMain.Cursor = Cursors.WaitCursor
                ' The current format is compacted in place and then opened and closed once, with a
                ' wait cursor shown while this runs.
                CompactarPMT(ruta_archivo)
                pmt = New clsPMTv8(ruta_archivo, ruta_archivo)
                pmt.Cerrar()
                frmMain.Cursor = Cursors.Default
        End Select
        ' Recomputed because a conversion may have changed the name. Case is kept here, since the
        ' value is reused only to build file names.
        extension_pmt = My.Computer.FileSystem.GetFileInfo(ruta_archivo).Extension
        Dim presupuestoUsado As Boolean = False

        ' A .cap file left by a session that has ended can be deleted, and it is removed silently.
        ' A .cap held open by another session survives the delete, which marks the budget as in
        ' use.
        If ExisteArchivo(ruta_archivo & ".cap") Then
            EliminarArchivo(ruta_archivo & ".cap")
            If ExisteArchivo(ruta_archivo & ".cap") Then
                presupuestoUsado = True
            End If
        End If


        If presupuestoUsado Then
            MessageBox.Show("El presupuesto seleccionado está siendo utilizado por otro usuario." & vbCrLf & _
                            "Se abrirá una copia del original.", "NORNEDOR")
            Dim nuevoArchivo As String
            Dim c As Integer = 0
            ' Copy names keep the full original name, so obra.pm7 gives obra.pm7-[copia].pm7, then
            ' obra.pm7-[copia]_0.pm7, obra.pm7-[copia]_1.pm7 and so on, until a free name is
            ' found.
            nuevoArchivo = My.Computer.FileSystem.GetFileInfo(ruta_archivo).Directory.FullName & "\" & _
                My.Computer.FileSystem.GetFileInfo(ruta_archivo).Name & "-[copia]" & extension_pmt
            While ExisteArchivo(nuevoArchivo)
                nuevoArchivo = My.Computer.FileSystem.GetFileInfo(ruta_archivo).Directory.FullName & "\" & _
                    My.Computer.FileSystem.GetFileInfo(ruta_archivo).Name & "-[copia]_" & c & extension_pmt
                c = c + 1
            End While
            CopiarArchivo(ruta_archivo, nuevoArchivo)
            ruta_archivo = nuevoArchivo
        End If

        ' With guardarLive SI, the default, the file is edited directly and the save button is
        ' hidden. Otherwise pmt works on a copy in Temp\presupuestos that remembers the real path
        ' as its original, and the save button is shown.
        If GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI") = "SI" Then
            ' pmtfs keeps the .cap file open with FileShare.None for the whole session. That is
            ' why another process's delete fails at the check above.
            pmtfs = New IO.FileStream(ruta_archivo & ".cap", IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            pmt = New clsPMTv8(ruta_archivo, ruta_archivo)
            frmMain.tsbGuardar.Visible = False
        Else
            'Creamos los archivos fs
            Dim ruta_temp As String = My.Application.Info.DirectoryPath & "\Temp\presupuestos\~tmp" & Now.Ticks & extension_pmt
            pmtfs = New IO.FileStream(ruta_archivo & ".cap", IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)

            ' The lock file is hidden except on UNC paths, which start with \\. Assigning
            ' Attributes replaces any other attributes the new file had.
            If ruta_archivo.StartsWith("\\") = False Then
                Dim inforuta As New IO.FileInfo(ruta_archivo & ".cap")
                inforuta.Attributes = IO.FileAttributes.Hidden
            End If


            CopiarArchivo(ruta_archivo, ruta_temp)
            ' The first argument is the file pmt works on and the second is the path it stands
            ' for. They are read back later as rutaPresupuesto and rutaOriginal.
            pmt = New clsPMTv8(ruta_temp, ruta_archivo)
            frmMain.tsbGuardar.Visible = True
        End If
        ' The backup is taken of the file pmt actually works on, which is the Temp copy when
        ' guardarLive is not SI.
        BackupArchivoOriginal(pmt.rutaPresupuesto)
        frmGrid1.Show()
    End Sub

    ''' <summary>
    ''' Identifies a file's format by which tables it can query, through a Jet 4.0 connection. The
    ''' order matters: a current file also has Conceptos and Descomposiciones, so Entidades is tried
    ''' first, and GuardarPresupuestoComo produces the older layout by dropping Entidades, which is
    ''' exactly what makes this probe return PMTv6. A file that cannot be opened shows the error and
    ''' returns 0, and a file that matches no layout also returns 0.
    ''' </summary>
    Public Function versionPMT(ByVal ruta_pmt As String) As Integer
        Dim cnn_temp As OleDb.OleDbConnection
        Dim sql As String
        Dim da As OleDb.OleDbDataAdapter
        Dim ds As DataSet

        Try
            cnn_temp = New OleDb.OleDbConnection
            cnn_temp.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_pmt
            cnn_temp.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Excepción al intentar abrir un presupuesto", MessageBoxButtons.OK)
            Return 0
        End Try
        '7
        Try
            ds = New DataSet
            sql = "SELECT COUNT(*) AS total FROM Entidades"
            da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
            da.Fill(ds, "Entidades")
            versionPMT = PMTv7
        Catch ex As Exception
            '6
            Try
                ds = New DataSet
                sql = "SELECT COUNT(*) AS total FROM Conceptos"
                da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
                da.Fill(ds, "Conceptos")
                sql = "SELECT COUNT(*) AS total FROM Descomposiciones"
                da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
                da.Fill(ds, "Descomposiciones")
                versionPMT = PMTv6
            Catch ex2 As Exception
                '3
                Try
                    ds = New DataSet
                    sql = "SELECT COUNT(*) AS total FROM indice"
                    da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
                    da.Fill(ds, "indice")
                    versionPMT = PMTv3
                Catch ex3 As Exception
                    '5
                    Try
                        ' v5 needs all three tables, Partidas, DP and otrosDatos; a file missing
                        ' any of them returns 0.
                        ds = New DataSet
                        sql = "SELECT COUNT(*) AS total FROM Partidas"
                        da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
                        da.Fill(ds, "Partidas")
                        sql = "SELECT COUNT(*) AS total FROM DP"
                        da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
                        da.Fill(ds, "DP")
                        sql = "SELECT COUNT(*) AS total FROM otrosDatos"
                        da = New OleDb.OleDbDataAdapter(sql, cnn_temp)
                        da.Fill(ds, "otrosDatos")
                        versionPMT = PMTv5
                    Catch ex4 As Exception
                        versionPMT = 0
                    End Try
                End Try
            End Try
        End Try
        ' Reached on every path after a successful Open, because the nested handlers never
        ' rethrow.
        cnn_temp.Close()

    End Function


    ''' <summary>
    ''' Switches db_pmt to another price base, given as a path or picked in a dialog. A given path
    ''' that does not exist, or that equals the current base, does nothing. Older formats are
    ''' converted after the user agrees, using the same rename scheme as AbrirPresupuesto. A refusal
    ''' or an unknown format reopens the previous base. After a switch, the path is stored for the
    ''' next start, the previous base's N concepts are offered, and the base buttons, the menu entry
    ''' and any loaded price tree are updated.
    ''' </summary>
    Public Sub CambiarBaseFuente(Optional ByVal nueva_base As String = "")
        Try
            Dim ruta As String = db_pmt.rutaOriginal
            Dim db_fuente As String
            If nueva_base <> "" Then
                If ExisteArchivo(nueva_base) Then
                    db_fuente = nueva_base
                    ' Choosing the base already in use returns before anything is closed.
                    If ruta = db_fuente Then Return
                Else
                    Return
                End If
            Else
                With frmMain.ofdAbrir
                    .Title = "Seleccione la base fuente que desea usar"
                    .Filter = "Bases de precios (*.pmt, *.pm7)|*.pmt;*.pm7"
                    .FileName = ""
                    .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"

                    If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                    If .FileName = "" Then Return
                    If ExisteArchivo(.FileName) = False Then
                        MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If

                    If ruta = .FileName Then Return

                    db_fuente = .FileName
                End With
            End If

            ' The current base is closed before the new file is probed. An unrecognised format or
            ' a cancelled conversion reopens the previous path.
            db_pmt.Cerrar()

            ' From this point db_pmt is closed, so every Case must assign a new db_pmt before
            ' leaving.
            Select Case versionPMT(db_fuente)
                Case 0
                    MessageBox.Show("No se reconoce el formato de la base. Consulte con el servicio técnico.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    db_pmt = New clsPMTv8(ruta, ruta)
                    Return
                Case PMTv3
                    Dim r As DialogResult
                    r = MessageBox.Show("La base que ha seleccionado pertenece a una versión anterior" & vbCrLf & _
                                    "de NORNEDOR. A continuación se convertirá al nuevo formato;" & vbCrLf & _
                                    "el proceso puede tardar varios minutos, pero una vez realizado" & vbCrLf & _
                                    "podrá cambiar entre una y otra base de forma inmediata.", "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                    If r = DialogResult.OK Then
                        If ExisteArchivo(db_fuente & ".v3") Then EliminarArchivo(db_fuente & ".v3")
                        Rename(db_fuente, Replace(db_fuente, ".pmt", ".pmt.v3", , , CompareMethod.Text))
                        ' The converted base is created as obra.pm7 beside obra.pmt.v3 and marked
                        ' as a price base before ConvertirPMTv3 runs.
                        db_pmt = New clsPMTv8(Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text), Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text))
                        db_pmt.SetBasePrecios(True)
                        db_pmt.ConvertirPMTv3()
                    Else
                        db_pmt = New clsPMTv8(ruta, ruta)
                        Return
                    End If
                Case PMTv5
                    Dim r As DialogResult
                    r = MessageBox.Show("La base que ha seleccionado pertenece a una versión anterior" & vbCrLf & _
                                    "de NORNEDOR. A continuación se convertirá al nuevo formato;" & vbCrLf & _
                                    "el proceso puede tardar varios minutos, pero una vez realizado" & vbCrLf & _
                                    "podrá cambiar entre una y otra base de forma inmediata.", "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                    If r = DialogResult.OK Then
                        If ExisteArchivo(db_fuente & ".v5") Then EliminarArchivo(db_fuente & ".v5")
                        Rename(db_fuente, Replace(db_fuente, ".pmt", ".pmt.v5", , , CompareMethod.Text))
                        db_pmt = New clsPMTv8(Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text), Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text))
                        db_pmt.SetBasePrecios(True)
                        db_pmt.ConvertirPMTv5()
                    Else
                        db_pmt = New clsPMTv8(ruta, ruta)
                        Return
                    End If

                ' v6 keeps a .v6 copy and is renamed to .pm7. CorregirPorcentajes runs instead of
                ' a conversion, the counterpart of the DesCorregirPorcentajes call in
                ' GuardarPresupuestoComo.
                Case PMTv6
                    Dim r As DialogResult
                    r = MessageBox.Show("La base que ha seleccionado pertenece a una versión anterior" & vbCrLf & _
                                    "de NORNEDOR. A continuación se convertirá al nuevo formato;" & vbCrLf & _
                                    "el proceso puede tardar unos minutos, pero una vez realizado" & vbCrLf & _
                                    "podrá cambiar entre una y otra base de forma inmediata.", "NORNEDOR", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                    If r = DialogResult.OK Then
                        If ExisteArchivo(db_fuente & ".v6") Then EliminarArchivo(db_fuente & ".v6")
                        CopiarArchivo(db_fuente, db_fuente & ".v6")
                        Rename(db_fuente, Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text))
                        db_pmt = New clsPMTv8(Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text), Replace(db_fuente, ".pmt", ".pm7", , , CompareMethod.Text))
                        db_pmt.SetBasePrecios(True)
                        db_pmt.CorregirPorcentajes()
                    Else
                        db_pmt = New clsPMTv8(ruta, ruta)
                        Return
                    End If

                Case PMTv7
                    ' A current-format base only needs opening and marking as a price base.
                    db_pmt = New clsPMTv8(db_fuente, db_fuente)
                    db_pmt.SetBasePrecios(True)
            End Select

            ' db_fuente, the path as chosen, is stored under the key LeerBaseFuente reads for this
            ' edition on the next start.
            If version_estudiantes Then
                SaveSetting("NORNEDOR", "CfgUser", "RBFv7Demo", db_fuente)
            Else
                SaveSetting("NORNEDOR", "CfgUser", "RBFv7", db_fuente)
            End If

            Dim temp_db_pmt As clsPMTv8
            Dim r2 As DialogResult
            Dim db_fuente_anterior As String

            ' A title containing [] marks the empty base, as in the [] case below, and no concepts
            ' are transferred to it. The previous base is reopened by path, because db_pmt now
            ' holds the new one.
            If db_pmt.titulo.Contains("[]") = False Then
                temp_db_pmt = New clsPMTv8(ruta, ruta)
                If temp_db_pmt.ExisteConcepto("N") Then
                    'CONTROL DE NUEVOS CONCEPTOS
                    db_fuente_anterior = temp_db_pmt.Concepto("N").GetDataTextoCorto
                    If db_fuente_anterior = "NUEVOS CONCEPTOS" Or db_fuente_anterior = "NUEVAS PARTIDAS" Then

                        If GetSetting("NORNEDOR", "CfgUser", "confRecuperarNPA", "") = "SI" Then
                            temp_db_pmt.EnviarNuevosConceptos_a_BaseFuente()
                        Else
                            ' The user is asked only when at least one child of N in the previous
                            ' base has a code missing from the new base. The loop stops at the
                            ' first such code, and if every code already exists the question is
                            ' skipped.
                            Dim padre_N As clsConcepto
                            Dim idx_padre_N As Long
                            Dim sql As String
                            Dim cmd As OleDb.OleDbCommand
                            Dim da As OleDb.OleDbDataAdapter
                            Dim ds As DataSet
                            padre_N = temp_db_pmt.Concepto("N")
                            idx_padre_N = padre_N.GetDataLong("idx")
                            ' idx_padre_N is a Long read from the base, so joining it into the SQL
                            ' text gives a plain number.
                            sql = "SELECT DISTINCT hijo FROM Descomposiciones WHERE [padre]=" & idx_padre_N
                            cmd = New OleDb.OleDbCommand(sql, temp_db_pmt.cnn)
                            da = New OleDb.OleDbDataAdapter(cmd)
                            ds = New DataSet
                            da.Fill(ds, "NuevosConceptos")
                            Dim dv As New DataView(ds.Tables("NuevosConceptos"))
                            Dim contador As Integer = 0
                            Dim sale As Boolean = False
                            Dim idx_nuevo As Long
                            Dim codigo_nuevo_buscar As String
                            Dim nuevo_cap As clsConcepto

                            While contador < dv.Count And sale = False
                                idx_nuevo = CLng(dv.Item(contador).Item("hijo"))
                                nuevo_cap = temp_db_pmt.Concepto(idx_nuevo)
                                codigo_nuevo_buscar = nuevo_cap.GetDataCodigo
                                sale = Not db_pmt.ExisteConcepto(codigo_nuevo_buscar)
                                contador = contador + 1
                            End While
                            If sale Then
                                r2 = MessageBox.Show("¿Desea enviar a la nueva base las partidas creadas por el usuario en la base anterior?", "NORNEDOR", _
                                                 MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                If r2 = Windows.Forms.DialogResult.Yes Then
                                    temp_db_pmt.EnviarNuevosConceptos_a_BaseFuente()
                                End If
                            End If
                        End If
                    End If

                End If
                temp_db_pmt.Cerrar()
            End If

            ' The title decides which base button shows. A title containing the tested text, or
            ' the empty-base title [], uses tsbBase, which shows blank text for []. Any other
            ' title uses tsbBase2.
            If db_pmt.titulo.Contains("PREOC") Then
                frmMain.tsbBase2.Visible = False
                frmMain.tsbBase.Visible = True
                frmMain.tsbBase.Text = db_pmt.titulo
                frmMain.tsbBase.ToolTipText = "Visualizar la base " & frmMain.tsbBase.Text
            ElseIf db_pmt.titulo = "[]" Then
                frmMain.tsbBase2.Visible = False
                frmMain.tsbBase.Visible = True
                frmMain.tsbBase.Text = ""
                frmMain.tsbBase.ToolTipText = "Base de precios Ø"
            Else
                frmMain.tsbBase.Visible = False
                frmMain.tsbBase2.Visible = True
                frmMain.tsbBase2.Text = db_pmt.titulo
                frmMain.tsbBase2.ToolTipText = "Visualizar la base " & frmMain.tsbBase2.Text
            End If
            frmMain.mnuBase3.Text = db_pmt.titulo
            ' A base found again undoes the disabling done when none could be found.
            frmMain.tsbBase.Enabled = True
            frmMain.tsbBase2.Enabled = True
            frmMain.mnuViewBaseFuente.Enabled = True
            ' The price tree in frmViewBase is rebuilt only when it was already loaded.
            If arbol_precios_cargado Then
                frmViewBase.CargarBasePrecios()
            End If
        Catch ex As Exception
            AddLog("modKernel.CambiarBaseFuente: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the current source base as a budget for editing. The price viewer is closed first.
    ''' db_pmt is then closed and moved to the empty null_pmt file, so the base file is held only
    ''' through pmt, and the base controls stay disabled until CambiarBaseFuente sets a base again.
    ''' </summary>
    Public Sub EditarBaseFuente()
        Try
            If isOpen("frmViewBase") Then frmViewBase.Close()
            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()
            Dim db As String = db_pmt.rutaOriginal
            db_pmt.Cerrar()
            db_pmt = New clsPMTv8(null_pmt.rutaOriginal, null_pmt.rutaOriginal)
            db_pmt.SetBasePrecios(True)
            With frmMain
                .tsbBase.Enabled = False
                .tsbBase.Text = ""
                .tsbBase.ToolTipText = ""
                .tsbBase2.Enabled = False
                .tsbBase2.Text = ""
                .tsbBase2.ToolTipText = ""
                .mnuViewBaseFuente.Enabled = False
            End With
            ' The base is passed as a path, so AbrirPresupuesto skips its dialog and the Bases
            ' warning. In developer mode it accepts only a .tdb.
            AbrirPresupuesto(db)
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
        Catch ex As Exception
            AddLog("modKernel.EditarBaseFuente: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the open budget under a new name. The grid's pending edits are written, the working
    ''' file is copied to the target, the grid is closed and the copy is opened in its place. A .pmt
    ''' target is converted to the older layout, and the original budget is reopened instead. The
    ''' target must be new, so an existing file is refused. Afterwards the user can copy the
    ''' attachments folder beside the new file.
    ''' </summary>
    Public Sub GuardarPresupuestoComo()
        Try
            Dim ruta_imagenes As String
            Dim ruta_adjuntos As String
            With frmMain.sfdGuardar
                .Title = "Guardar como..."
                Dim extension As String
                If version_desarrolladores Then
                    .Filter = "Bases automáticos NORNEDOR (*.tdb)|*.tdb"
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                        .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDirDes", "")
                    Else
                        .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
                    End If
                    extension = ".tdb"
                Else
                    .Filter = "Presupuestos de NORNEDOR v7 (*.pm7)|*.pm7|Versiones anteriores de NORNEDOR - v6 (*.pmt)|*.pmt"
                    If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                        .InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
                    Else
                        .InitialDirectory = My.Application.Info.DirectoryPath & "\Presupuestos\"
                    End If
                    extension = ".pm7"
                End If

                ' The current name is proposed, and an answer equal to nombrePMT does nothing.
                .FileName = pmt.nombrePMT
                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
                If .FileName = "" Then Return
                If .Filter.EndsWith(".pmt") Then
                    'Manteniendo la extensión original.
                Else
                    If .FileName.ToLower.EndsWith(extension) = False Then .FileName = .FileName & extension
                End If
                If .FileName = pmt.nombrePMT Then Return
                If ExisteArchivo(.FileName) Then
                    MessageBox.Show("El archivo elegido ya existe. Seleccione otro nombre.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                frmMain.Cursor = Cursors.WaitCursor
                frmMain.ActivarBarraProgreso()
                Dim ruta_pmt As String = pmt.rutaPresupuesto
                Dim ruta_original As String = pmt.rutaOriginal ' on a working copy (guardarLive NO) ruta_pmt is the Temp copy
                ' The budget is backed up under its title before anything is copied.
                BackupArchivo(pmt.titulo, ruta_pmt, False, True)
                ruta_imagenes = pmt.rutaAdjuntos
                ' The new file's attachment folder is its path without the four-character
                ' extension, so D:\obras\casa.pm7 gives D:\obras\casa.
                ruta_adjuntos = .FileName.Substring(0, .FileName.Length - 4)
                ' The texts typed in the grid are still only in the DataSet: written first, so the copy has them.
                UpdateDataSetPMT()
                CopiarArchivo(ruta_pmt, .FileName)
                frmGrid1.Close()
                ' Answered Cancel, the grid stays open: the copy goes and the old budget stays as it was.
                If isOpen("frmGrid1") Then
                    EliminarArchivo(.FileName)
                    frmMain.DesactivarBarraProgreso()
                    frmMain.Cursor = Cursors.Default
                    Return
                End If
                ' The save button is disabled before the reopen, which shows or hides it again
                ' according to guardarLive.
                frmMain.tsbGuardar.Enabled = False
                ' A .pmt target has its percentages reverted and the Entidades table dropped,
                ' which versionPMT reads as v6. The copy is then closed, and the budget being
                ' edited is reopened from its original path rather than from the copy.
                If .FileName.ToLower.EndsWith(".pmt") Then
                    pmt = New clsPMTv8(.FileName, .FileName)
                    pmt.DesCorregirPorcentajes()
                    pmt.Ejecutar("DROP TABLE Entidades")
                    pmt.Cerrar()
                    AbrirPresupuesto(ruta_original)
                Else
                    AbrirPresupuesto(.FileName)
                End If

            End With
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            ' The question appears only when the old attachments folder exists. The destination is
            ' the path computed before the grid was closed.
            If ExisteCarpeta(ruta_imagenes) Then
                If MessageBox.Show("¿Desea copiar los archivos adjuntos del presupuesto original?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    CopiarCarpeta(ruta_imagenes, ruta_adjuntos)
                End If
            End If

        Catch ex As Exception
            modTools.AddLog("modKernel.GuardarComo: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Reads each setting with its default and writes it back. After every start each key therefore
    ''' exists with either the user's value or the default, and later comparisons with NO or SI find
    ''' a value instead of an empty string. GetSetting and SaveSetting keep these under the current
    ''' user's VB and VBA Program Settings key in the registry. Ruta is always overwritten with the
    ''' installation folder.
    ''' </summary>
    Private Sub CargarConfiguracionGeneral()
        Try
            Dim val As String = GetSetting("NORNEDOR", "CfgUser", "confAbrirAvanzado", "NO")
            SaveSetting("NORNEDOR", "CfgUser", "confAbrirAvanzado", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "NO")
            SaveSetting("NORNEDOR", "CfgUser", "confUltimoDir", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confPreguntarReemp", "NO")
            SaveSetting("NORNEDOR", "CfgUser", "confPreguntarReemp", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", "NO")
            SaveSetting("NORNEDOR", "CfgUser", "confPreguntarSupr", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confAltoFila", "240")
            SaveSetting("NORNEDOR", "CfgUser", "confAltoFila", val)
            val = GetSetting("NORNEDOR", "CfgUser", "numVueltasAJP", "3")
            SaveSetting("NORNEDOR", "CfgUser", "numVueltasAJP", val)
            val = GetSetting("NORNEDOR", "CfgUser", "margenErrorAJP", "0.01")
            SaveSetting("NORNEDOR", "CfgUser", "margenErrorAJP", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confBC3recuperarPP", "NO")
            SaveSetting("NORNEDOR", "CfgUser", "confBC3recuperarPP", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confFontFamily", "Tahoma")
            SaveSetting("NORNEDOR", "CfgUser", "confFontFamily", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confFontSize", "8")
            SaveSetting("NORNEDOR", "CfgUser", "confFontSize", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", "Presupuesto")
            SaveSetting("NORNEDOR", "CfgUser", "confColumna%Resumen", val)
            val = GetSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", "Certificado")
            SaveSetting("NORNEDOR", "CfgUser", "confColumna%Partidas", val)

            val = GetSetting("NORNEDOR", "CfgUser", "confRecuperarNPA", "NO")
            SaveSetting("NORNEDOR", "CfgUser", "confRecuperarNPA", val)

            val = GetSetting("NORNEDOR", "Settings", "VerRejilla2", "SI")
            SaveSetting("NORNEDOR", "Settings", "VerRejilla2", val)

            val = GetSetting("NORNEDOR", "Settings", "VerRejillaM", "SI")
            SaveSetting("NORNEDOR", "Settings", "VerRejillaM", val)

            val = GetSetting("NORNEDOR", "Settings", "VerRejillaC", "NO")
            SaveSetting("NORNEDOR", "Settings", "VerRejillaC", val)

            SaveSetting("NORNEDOR", "CfgUser", "Ruta", My.Application.Info.DirectoryPath)

        Catch ex As Exception
            AddLog("modKernel.CargarConfiguracionGeneral: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Compacts a Jet file through JRO into the path plus .tmp, then replaces the original with the
    ''' compacted file. After a 500 ms pause, the .ldb lock file, named from the path without its
    ''' last four characters (obra.pm7 gives obra.ldb), is deleted. If it is still there, the file
    ''' is open elsewhere and compaction is skipped. An error in CompactDatabase leaves the original
    ''' untouched and is only logged.
    ''' </summary>
    Public Sub CompactarPMT(ByVal ruta_pmt As String)
        Try
            Dim jro As New JRO.JetEngine

            Threading.Thread.Sleep(500)
            EliminarArchivo(ruta_pmt.Substring(0, ruta_pmt.Length - 4) & ".ldb")
            If ExisteArchivo(ruta_pmt.Substring(0, ruta_pmt.Length - 4) & ".ldb") Then Return

            Dim tmp As String = ruta_pmt & ".tmp"
            ' Any leftover .tmp from an earlier attempt is removed first, because CompactDatabase
            ' needs a destination that does not exist.
            EliminarArchivo(tmp)
            jro.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta_pmt, _
                                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & tmp)
            EliminarArchivo(ruta_pmt)
            Rename(tmp, ruta_pmt)
        Catch ex As Exception
            AddLog("modKernel.CompactarPMT: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the "N" items of a base in the older Partidas format into the current source base
    ''' through xp_pmt. The scratch tables are emptied before and after, so earlier contents never
    ''' leak in. Nothing is done when the old base has no DP row under N.
    ''' </summary>
    Public Sub RecuperarNuevosConceptos_BaseAnterior(ByVal ruta_base_anterior As String)
        Try

            Dim cnn_ant As New OleDb.OleDbConnection
            xp_pmt.Ejecutar("DELETE * FROM Conceptos")
            xp_pmt.Ejecutar("DELETE * FROM Descomposiciones")
            xp_pmt.Ejecutar("DELETE * FROM LineasMedicion")
            xp_pmt.Ejecutar("DELETE * FROM LineasCertificacion")
            xp_pmt.dataset.Clear()
            cnn_ant.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ruta_base_anterior
            cnn_ant.Open()

            ' The older layout lists the user's concepts as DP rows whose partida is N, and each
            ' row's codigo names one concept.
            Dim sql As String = "SELECT * FROM DP WHERE [partida]='N'"
            Dim cmd As New OleDb.OleDbCommand(sql, cnn_ant)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Partidas")
            Dim dv As New DataView(ds.Tables("Partidas"))
            ' Returning here skips the second cleanup; the scratch tables are already empty from
            ' the first.
            If dv.Count = 0 Then Return

            Dim idx_capitulo As Long = xp_pmt.CrearNuevoConcepto
            Dim capTemporal As clsConcepto = xp_pmt.Concepto(idx_capitulo)
            ' A chapter N with the marker short text is built in the scratch file. This is the
            ' same marker LeerBaseFuente and CambiarBaseFuente look for. Field values are set
            ' through datos and committed by SetDatos, and the chapter is attached under parent 0
            ' at position 1.
            With capTemporal
                .datos.codigo = "N"
                .datos.textocorto = "NUEVOS CONCEPTOS"
                .datos.es_capitulo = True
                .datos.contiene_subcapitulos = False
                .datos.tipo = "0"
                .datos.uso = 1
            End With
            capTemporal.SetDatos()

            xp_pmt.CrearNuevaPartida(0, idx_capitulo, 1)

            Dim i As Integer
            Dim cont_nuevo_concepto As Integer = 1
            Dim codigo_nuevo As String
            Dim idx_nuevo As Long
            Dim nuevoConcepto As clsConcepto
            ' Each non-empty code is copied from the old file and linked under N at positions 1,
            ' 2, 3 in DP order. An empty code is skipped without using up a position.
            For i = 0 To dv.Count - 1
                codigo_nuevo = dv.Item(i).Item("codigo").ToString
                If codigo_nuevo <> "" Then
                    xp_pmt.RecuperarNuevoConcepto_BaseAnterior(ruta_base_anterior, codigo_nuevo)
                    nuevoConcepto = xp_pmt.Concepto(codigo_nuevo)
                    idx_nuevo = nuevoConcepto.GetDataLong("idx")
                    xp_pmt.CrearNuevaPartida(idx_capitulo, idx_nuevo, cont_nuevo_concepto)
                    cont_nuevo_concepto = cont_nuevo_concepto + 1
                End If
            Next

            ' The scratch chapter's concepts are sent into the source base, and the Ejecutar calls
            ' that follow empty the scratch file again.
            xp_pmt.EnviarNuevosConceptos_a_BaseFuente()

            xp_pmt.Ejecutar("DELETE * FROM Conceptos")
            xp_pmt.Ejecutar("DELETE * FROM Descomposiciones")
            xp_pmt.Ejecutar("DELETE * FROM LineasMedicion")
            xp_pmt.Ejecutar("DELETE * FROM LineasCertificacion")
            xp_pmt.dataset.Clear()

        Catch ex As Exception
            AddLog("modKernel.RecuperarNuevosConceptos_BaseAnterior: " & ex.Message)
            MessageBox.Show("No se pudieron recuperar todos los conceptos de la base anterior. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Copies attachments from a chosen .pm7 base into the open budget, matching concepts by code.
    ''' For each source concept that has attachments and whose code exists in pmt, the attachments
    ''' are read in posicion order and added to the matching concept. A title of # keeps
    ''' nombre_archivo as stored; any other title points to a file under the source's attachment
    ''' folder.
    ''' </summary>
    Public Sub RecuperarArchivosAdjuntosBase()
        'Creamos una nueva conexión
        With frmMain.ofdAbrir
            .Title = "Seleccione la base origen"
            .Filter = "Bases de precios de NORNEDOR (*.pm7)|*.pm7"
            .FileName = ""
            .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
            If .FileName = "" Then Return
            If ExisteArchivo(.FileName) = False Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' Choosing the file that pmt was opened from does nothing.
            If pmt.rutaOriginal = .FileName Then Return
            Dim db_origen As New clsPMTv8(.FileName, .FileName)
            Dim sql As String = "SELECT DISTINCT(id_concepto) FROM Adjuntos"
            Dim cmd As New OleDb.OleDbCommand(sql, db_origen.cnn)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Adjuntos")
            Dim dv As New DataView(ds.Tables("Adjuntos"))
            Dim idx_capitulo_origen As Long
            Dim cap_origen As clsConcepto
            Dim codigo_capitulo_origen As String
            Dim existe_capitulo_origen As Boolean
            Dim idx_capitulo_destino As Long
            Dim cap_destino As clsConcepto
            Dim existe_capitulo_destino As Boolean
            Dim ruta_archivo As String
            Dim info_archivo As String
            Dim idx_referencia As Long
            Dim codigo_referencia As String
            Dim idx_referencia_destino As Long
            Dim sql_adjuntos As String
            Dim cmd_adjuntos As OleDb.OleDbCommand
            Dim da_adjuntos As OleDb.OleDbDataAdapter
            Dim ds_adjuntos As DataSet
            Dim dv_adjuntos As DataView
            Dim nombre_archivo As String
            Dim titulo_archivo As String
            frmMain.IniciarBarraProgreso(dv.Count)
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx_capitulo_origen = CLng(dv.Item(i).Item("id_concepto"))
                ' Attachment rows whose concept no longer exists in the source are skipped.
                existe_capitulo_origen = db_origen.ExisteConcepto(idx_capitulo_origen)
                If existe_capitulo_origen Then
                    cap_origen = db_origen.Concepto(idx_capitulo_origen)
                    codigo_capitulo_origen = cap_origen.GetDataCodigo
                    frmMain.txtInfo.Text = codigo_capitulo_origen
                    existe_capitulo_destino = pmt.ExisteConcepto(codigo_capitulo_origen)
                    If existe_capitulo_destino Then
                        cap_destino = pmt.Concepto(codigo_capitulo_origen)
                        idx_capitulo_destino = cap_destino.GetDataLong("idx")
                        sql_adjuntos = "SELECT * FROM Adjuntos WHERE [id_concepto]=" & idx_capitulo_origen & " ORDER BY posicion;"
                        cmd_adjuntos = New OleDb.OleDbCommand(sql_adjuntos, db_origen.cnn)
                        da_adjuntos = New OleDb.OleDbDataAdapter(cmd_adjuntos)
                        ds_adjuntos = New DataSet
                        da_adjuntos.Fill(ds_adjuntos, "AdjuntosConcepto")
                        dv_adjuntos = New DataView(ds_adjuntos.Tables("AdjuntosConcepto"))
                        For j = 0 To (dv_adjuntos.Count - 1)
                            nombre_archivo = CStr(dv_adjuntos.Item(j).Item("nombre_archivo"))
                            titulo_archivo = CStr(dv_adjuntos.Item(j).Item("titulo"))
                            idx_referencia = CLng(dv_adjuntos.Item(j).Item("id_referencia"))
                            info_archivo = ""
                            If titulo_archivo = "#" Then
                                ruta_archivo = nombre_archivo
                            Else
                                If idx_referencia <> idx_capitulo_origen Then
                                    If db_origen.ExisteConcepto(idx_referencia) Then
                                        codigo_referencia = db_origen.Concepto(idx_referencia).GetDataCodigo
                                        If pmt.ExisteConcepto(codigo_referencia) Then
                                            idx_referencia_destino = pmt.Concepto(codigo_referencia).GetDataLong("idx")
                                        Else
                                            idx_referencia_destino = idx_capitulo_destino
                                        End If
                                    Else
                                        idx_referencia_destino = idx_capitulo_destino
                                    End If
                                Else
                                    idx_referencia_destino = idx_capitulo_destino
                                End If
                                ' The source file path is the source attachment folder, then the
                                ' id_referencia subfolder, then the stored name: id_referencia 57
                                ' with plano.pdf gives folder\57\plano.pdf.
                                ruta_archivo = db_origen.rutaAdjuntos & "\" & idx_referencia & "\" & nombre_archivo
                            End If
                            cap_destino.AñadirArchivoAdjunto(0, ruta_archivo, 0, titulo_archivo, info_archivo)
                        Next
                    End If
                    My.Application.DoEvents()
                    ' The cached tables of both files are cleared after each concept, so the next
                    ' pass reads fresh rows.
                    pmt.ClearDataSet("Adjuntos")
                    pmt.ClearDataSet("Conceptos")
                    db_origen.ClearDataSet("Conceptos")
                End If
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Recuperación de archivos finalizado", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End With

    End Sub

    ''' <summary>
    ''' Copies the tipo field from a chosen base into the open budget for each source concept whose
    ''' tipo contains an A or a B, matched by code. Concepts missing from pmt are skipped, and
    ''' changes are written after each concept.
    ''' </summary>
    Public Sub RecuperarImportanciaBase()
        'Creamos una nueva conexión
        With frmMain.ofdAbrir
            .Title = "Seleccione la base origen"
            .Filter = "Bases de precios de NORNEDOR (*.pm7)|*.pm7"
            .FileName = ""
            .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
            If .FileName = "" Then Return
            If ExisteArchivo(.FileName) = False Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            If pmt.rutaOriginal = .FileName Then Return
            Dim db_origen As New clsPMTv8(.FileName, .FileName)
            ' LIKE with % and the bracket class [AB] matches any tipo containing an A or a B
            ' anywhere, such as AB, xA or B.
            Dim sql As String = "SELECT idx FROM Conceptos WHERE ([tipo] LIKE '%[AB]%') ORDER BY codigo"
            Dim cmd As New OleDb.OleDbCommand(sql, db_origen.cnn)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Conceptos")
            Dim dv As New DataView(ds.Tables("Conceptos"))

            frmMain.IniciarBarraProgreso(dv.Count)
            frmMain.Cursor = Cursors.WaitCursor

            Dim idx_partida As Long
            Dim partida As clsConcepto
            Dim codigo_partida As String
            Dim tipo_partida As String
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx_partida = CLng(dv.Item(i).Item("idx"))
                partida = db_origen.Concepto(idx_partida)
                codigo_partida = partida.GetDataCodigo
                frmMain.txtInfo.Text = codigo_partida
                tipo_partida = partida.GetDataTipo
                If pmt.ExisteConcepto(codigo_partida) Then
                    pmt.Concepto(codigo_partida).SetDataString("tipo", tipo_partida)
                End If
                pmt.UpdateDataSet("Conceptos")
                pmt.ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Duplicación de importancia realizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End With
    End Sub

    ''' <summary>
    ''' Compares the price of every concept in the open budget with the concept of the same code in
    ''' a chosen base, and only reports the result. A code whose price differs is written to the
    ''' debug output, and a code missing from the base is written with a NEW: prefix. Debug.Print
    ''' produces output only in builds with DEBUG defined, so other builds show just the final
    ''' message.
    ''' </summary>
    Public Sub CompararPreciosBase()
        'Creamos una nueva conexión
        With frmMain.ofdAbrir
            .Title = "Seleccione la base origen"
            .Filter = "Bases de precios de NORNEDOR (*.pm7)|*.pm7"
            .FileName = ""
            .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
            If .FileName = "" Then Return
            If ExisteArchivo(.FileName) = False Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            If pmt.rutaOriginal = .FileName Then Return
            Dim db_origen As New clsPMTv8(.FileName, .FileName)
            ' The list comes from pmt, not from the source, so concepts present only in the source
            ' are never reported.
            Dim sql As String = "SELECT idx FROM Conceptos ORDER BY codigo"
            Dim cmd As New OleDb.OleDbCommand(sql, pmt.cnn)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Conceptos")
            Dim dv As New DataView(ds.Tables("Conceptos"))

            frmMain.IniciarBarraProgreso(dv.Count)
            frmMain.Cursor = Cursors.WaitCursor

            Dim idx As Long
            Dim concepto As clsConcepto
            Dim codigo As String
            Dim precio As Decimal
            Dim concepto_prev As clsConcepto
            Dim precio_prev As Decimal
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx = CLng(dv.Item(i).Item("idx"))
                concepto = pmt.Concepto(idx)
                codigo = concepto.GetDataCodigo
                precio = concepto.GetDataPrecio
                frmMain.txtInfo.Text = codigo
                If db_origen.ExisteConcepto(codigo) Then
                    concepto_prev = db_origen.Concepto(codigo)
                    precio_prev = concepto_prev.GetDataPrecio
                    If precio = precio_prev Then
                    Else
                        Debug.Print(codigo)
                    End If
                Else
                    Debug.Print("NEW: " & codigo)
                End If
                pmt.ClearDataSet("Conceptos")
                db_origen.ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Comparación finalizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End With
    End Sub
    ''' <summary>
    ''' Copies the resumen field from a chosen .pmc base into the open budget for each source
    ''' concept with a non-empty resumen, matched by code. Codes missing from pmt are skipped.
    ''' </summary>
    Public Sub RecuperarVinculosBase()
        'Creamos una nueva conexión
        With frmMain.ofdAbrir
            .Title = "Seleccione la base origen"
            .Filter = "Bases de precios de NORNEDOR (*.pmc)|*.pmc"
            .FileName = ""
            .InitialDirectory = My.Application.Info.DirectoryPath & "\Bases\"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
            If .FileName = "" Then Return
            If ExisteArchivo(.FileName) = False Then
                MessageBox.Show("Error: no existe el archivo indicado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            If pmt.rutaOriginal = .FileName Then Return
            Dim db_origen As New clsPMTv8(.FileName, .FileName)
            ' In Jet SQL a NULL resumen also fails the <> '' test, so only rows that contain text
            ' are read.
            Dim sql As String = "SELECT idx FROM Conceptos WHERE ([resumen] <> '') ORDER BY codigo"
            Dim cmd As New OleDb.OleDbCommand(sql, db_origen.cnn)
            Dim da As New OleDb.OleDbDataAdapter(cmd)
            Dim ds As New DataSet
            da.Fill(ds, "Conceptos")
            Dim dv As New DataView(ds.Tables("Conceptos"))

            frmMain.IniciarBarraProgreso(dv.Count)
            frmMain.Cursor = Cursors.WaitCursor

            Dim idx_partida As Long
            Dim partida As clsConcepto
            Dim codigo_partida As String
            Dim resumen_partida As String
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx_partida = CLng(dv.Item(i).Item("idx"))
                partida = db_origen.Concepto(idx_partida)
                codigo_partida = partida.GetDataCodigo
                frmMain.txtInfo.Text = codigo_partida
                resumen_partida = partida.GetDataString("resumen")
                If pmt.ExisteConcepto(codigo_partida) Then
                    pmt.Concepto(codigo_partida).SetDataString("resumen", resumen_partida)
                End If
                pmt.UpdateDataSet("Conceptos")
                pmt.ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Duplicación de vínculos realizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End With
    End Sub
    ''' <summary>
    ''' Opens the PLANTILLA_XLS_PMT template with whatever program is registered for .xls files. The
    ''' default value of HKCR\.xls names a file type, that type's shell\open\command value gives the
    ''' command, and the quoted local path of the template is appended to it. If a key is missing,
    ''' OpenSubKey returns Nothing, the next call throws, and the error is only logged without
    ''' telling the user.
    ''' </summary>
    Public Sub AbrirPlantillaXLS_PMT()
        Try
            Dim ruta_xlt As String = My.Application.Info.DirectoryPath & "\Plantillas\" & PLANTILLA_XLS_PMT
            Dim extension, tipo As String
            Dim oLlave As RegistryKey
            Dim Pref As String
            extension = ".xls"
            oLlave = Registry.ClassesRoot.OpenSubKey(extension)
            tipo = oLlave.GetValue("").ToString 'Ej: Excel.Sheet.8
            oLlave = Registry.ClassesRoot.OpenSubKey(tipo & "\shell\open\command")
            Pref = oLlave.GetValue("").ToString
            If Pref <> "" Then
                Pref = Pref & " " & Chr(34) & RutaLocal(ruta_xlt) & Chr(34)
                Shell(Pref, AppWinStyle.NormalFocus)
            Else
                MessageBox.Show("Error al abrir la plantilla. Consulte la ayuda para abrirla manualmente.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            AddLog("modKernel.AbrirPlantillaXLS_PMT: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Before an Excel export or template: the listings folder must exist, the Excel template must
    ''' be in Plantillas and a program must be registered for .xls files; otherwise the user is told.
    ''' </summary>
    Public Sub ComprobarRequisitosExcel()
        Try
            CrearCarpeta(My.Application.Info.DirectoryPath & "\Temp\listados")
            ' ElseIf means only the first unmet requirement is reported. CrearCarpeta is called
            ' without an ExisteCarpeta check.
            If Not ExisteArchivo(My.Application.Info.DirectoryPath & "\Plantillas\" & PLANTILLA_EXCEL) Then
                MessageBox.Show("No se encuentra la plantilla " & PLANTILLA_EXCEL & " en la carpeta Plantillas." & vbCrLf & _
                                "Reinstale el programa o consulte al servicio técnico.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf Registry.ClassesRoot.OpenSubKey(".xls") Is Nothing Then
                MessageBox.Show("Para esta opción es necesario tener instalado Microsoft Excel.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            AddLog("modKernel.ComprobarRequisitosExcel: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same registry lookup and launch as AbrirPlantillaXLS_PMT, for the PLANTILLA_EXCEL template.
    ''' </summary>
    Public Sub AbrirPlantillaEXCEL()
        Try
            Dim ruta_xlt As String = My.Application.Info.DirectoryPath & "\Plantillas\" & PLANTILLA_EXCEL
            Dim extension, tipo As String
            Dim oLlave As RegistryKey
            Dim Pref As String
            extension = ".xls"
            oLlave = Registry.ClassesRoot.OpenSubKey(extension)
            tipo = oLlave.GetValue("").ToString 'Ej: Excel.Sheet.8
            oLlave = Registry.ClassesRoot.OpenSubKey(tipo & "\shell\open\command")
            Pref = oLlave.GetValue("").ToString
            If Pref <> "" Then
                Pref = Pref & " " & Chr(34) & RutaLocal(ruta_xlt) & Chr(34)
                Shell(Pref, AppWinStyle.NormalFocus)
            Else
                MessageBox.Show("Error al abrir la plantilla. Consulte la ayuda para abrirla manualmente.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            AddLog("modKernel.AbrirPlantillaEXCEL: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shortens stored attachment names for the open budget's # entries. A nombre_archivo starting
    ''' with C:\ is cut to the part after its last backslash, so C:\docs\secciones\portada.pdf
    ''' becomes portada.pdf. Names on other drives, or already without a folder, are left as they
    ''' are. Each change is saved by row idx through SetNombreAdjunto.
    ''' </summary>
    Public Sub CorregirSecciones()
        Try
            Dim sql As String
            Dim cmd As OleDb.OleDbCommand
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As DataSet
            Dim dv As DataView

            sql = "SELECT * FROM Adjuntos WHERE ([titulo]='#')"
            cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet()
            da.Fill(ds, "Adjuntos")
            dv = New DataView(ds.Tables("Adjuntos"))
            frmMain.IniciarBarraProgreso(dv.Count)
            frmMain.Cursor = Cursors.WaitCursor
            Dim idx As Long
            Dim nombre_archivo As String
            Dim pos As Integer
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx = CLng(dv.Item(i).Item("idx"))
                nombre_archivo = CStr(dv.Item(i).Item("nombre_archivo"))
                If nombre_archivo.StartsWith("C:\") Then
                    pos = nombre_archivo.LastIndexOf("\")
                    nombre_archivo = nombre_archivo.Substring(pos + 1)
                    pmt.SetNombreAdjunto(idx, nombre_archivo)
                End If
                pmt.ClearDataSet("Adjuntos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Recuperación de secciones finalizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLog("modKernel.RecuperarArchivosAdjuntosBase: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same query and the same name shortening as CorregirSecciones; only the closing
    ''' message differs.
    ''' </summary>
    Public Sub CorregirPosiciones()
        Try
            Dim sql As String
            Dim cmd As OleDb.OleDbCommand
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As DataSet
            Dim dv As DataView

            sql = "SELECT * FROM Adjuntos WHERE ([titulo]='#')"
            cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet()
            da.Fill(ds, "Adjuntos")
            dv = New DataView(ds.Tables("Adjuntos"))
            frmMain.IniciarBarraProgreso(dv.Count)
            frmMain.Cursor = Cursors.WaitCursor
            Dim idx As Long
            Dim nombre_archivo As String
            Dim pos As Integer
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx = CLng(dv.Item(i).Item("idx"))
                nombre_archivo = CStr(dv.Item(i).Item("nombre_archivo"))
                If nombre_archivo.StartsWith("C:\") Then
                    pos = nombre_archivo.LastIndexOf("\")
                    nombre_archivo = nombre_archivo.Substring(pos + 1)
                    pmt.SetNombreAdjunto(idx, nombre_archivo)
                End If
                pmt.ClearDataSet("Adjuntos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Recuperación de posiciones finalizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLog("modKernel.RecuperarArchivosAdjuntosBase: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Asks every concept of the open budget that has attachments to reorder them with
    ''' OrdenarArchivosAdjuntos. It works one concept at a time and clears the Conceptos cache after
    ''' each.
    ''' </summary>
    Public Sub CorregirPosicionesAdjuntos()
        Try
            Dim sql As String
            Dim cmd As OleDb.OleDbCommand
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As DataSet
            Dim dv As DataView

            sql = "SELECT DISTINCT id_concepto FROM Adjuntos"
            cmd = New OleDb.OleDbCommand(sql, pmt.cnn)
            da = New OleDb.OleDbDataAdapter(cmd)
            ds = New DataSet()
            da.Fill(ds, "Adjuntos")
            dv = New DataView(ds.Tables("Adjuntos"))
            frmMain.IniciarBarraProgreso(dv.Count)
            frmMain.Cursor = Cursors.WaitCursor
            Dim cap As clsConcepto
            Dim idx As Long
            For i = 0 To (dv.Count - 1)
                frmMain.AsignarRelacionProgreso(i)
                idx = CLng(dv.Item(i).Item("id_concepto"))
                cap = pmt.Concepto(idx)
                cap.OrdenarArchivosAdjuntos()
                pmt.ClearDataSet("Conceptos")
                My.Application.DoEvents()
            Next
            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Cursors.Default
            MessageBox.Show("Corrección de posiciones finalizada", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            AddLog("modKernel.RecuperarArchivosAdjuntosBase: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Writes the four cached tables of pmt to its file in a fixed order: concepts, decompositions,
    ''' measurement lines, certification lines. If any write fails, pmt is closed, a new clsPMTv8 is
    ''' opened on the same working and original paths, and the user is told the latest changes were
    ''' not saved.
    ''' </summary>
    Public Sub UpdateDataSetPMT()
        Try
            pmt.UpdateDataSet("Conceptos")
            pmt.UpdateDataSet("Descomposiciones")
            pmt.UpdateDataSet("LineasMedicion")
            pmt.UpdateDataSet("LineasCertificacion")
        Catch ex As Exception
            Dim ruta_presupuesto As String = pmt.rutaPresupuesto
            Dim ruta_original As String = pmt.rutaOriginal
            pmt.Cerrar()
            pmt = New clsPMTv8(ruta_presupuesto, ruta_original)
            MessageBox.Show("No se han podido guardar los últimos cambios. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the same four tables without writing them. Call UpdateDataSetPMT first when pending
    ''' edits must reach the file.
    ''' </summary>
    Public Sub ClearDataSetPMT()
        pmt.ClearDataSet("Conceptos")
        pmt.ClearDataSet("Descomposiciones")
        pmt.ClearDataSet("LineasMedicion")
        pmt.ClearDataSet("LineasCertificacion")
    End Sub

End Module
