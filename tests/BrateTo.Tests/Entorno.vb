Imports System.IO
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: one UI thread for every form (the program's default instances live on
''' the thread that made them), the start of the program past the licence check, and the answer
''' to the message boxes the program's code shows on its way.
''' </summary>
Public Module Entorno
    Private hilo As Thread
    Private ReadOnly cola As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private iniciado As Boolean
    Friend WithEvents reloj As System.Windows.Forms.Timer

    ''' <summary>The program's default form instances (frmMain, frmGrid1...) of the UI thread.</summary>
    Friend ReadOnly Property Formas As BrateTo.My.MyProject.MyForms
        Get
            Return BrateTo.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Answer given to each message box the program shows while a test runs.</summary>
    Public Respuesta As DialogResult = DialogResult.OK
    ''' <summary>
    ''' File name typed into the next open/save dialog the program shows (then it is cleared); with
    ''' Nothing the dialog is cancelled.
    ''' </summary>
    Public RutaDialogo As String
    ''' <summary>Texts of the message boxes answered, in order.</summary>
    Public ReadOnly Mensajes As New List(Of String)

    ''' <summary>Runs accion on the UI thread and rethrows what it throws.</summary>
    Public Sub EnUI(ByVal accion As Action)
        If hilo Is Nothing Then
            hilo = New Thread(AddressOf Bucle)
            hilo.IsBackground = True
            hilo.SetApartmentState(ApartmentState.STA)
            hilo.Start()
        End If
        Dim fallo As Exception = Nothing
        Using hecho As New ManualResetEventSlim(False)
            cola.Add(Sub()
                         Try
                             accion()
                         Catch ex As Exception
                             fallo = ex
                         Finally
                             hecho.Set()
                         End Try
                     End Sub)
            hecho.Wait()
        End Using
        If fallo IsNot Nothing Then Throw New Exception(fallo.Message, fallo)
    End Sub

    Private Sub Bucle()
        ' The program is written for Spanish settings (dates dd/MM/yyyy, decimal comma), as the README's start.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
        Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture
        AddHandler Application.ThreadException, Sub(s, e) ErroresEventos.Add(e.Exception)
        reloj = New System.Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
        Do
            Dim accion As Action = Nothing
            If cola.TryTake(accion, 20) Then accion()
            Eventos()
        Loop
    End Sub

    ''' <summary>Lets the UI thread run its pending events for a while (timers, layout).</summary>
    Public Sub Esperar(ByVal milisegundos As Integer)
        EnUI(Sub()
                 Dim fin As Date = Now.AddMilliseconds(milisegundos)
                 Do While Now < fin
                     Eventos()
                     Thread.Sleep(10)
                 Loop
             End Sub)
    End Sub

    ' An event that fails inside the window system's own code (Mono's MDI) is noted, not fatal.
    Public ReadOnly ErroresEventos As New List(Of Exception)
    Private Sub Eventos()
        Try
            Application.DoEvents()
        Catch ex As Exception
            ErroresEventos.Add(ex)
        End Try
    End Sub

    ' Message boxes run their own modal loop; this timer ticks inside it and answers them.
    Private Sub reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles reloj.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.GetType.Name = "MessageBoxForm" Then
                Dim texto As String = String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text))
                Dim campo = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If campo IsNot Nothing Then texto = CStr(campo.GetValue(f))
                Mensajes.Add(texto)
                f.DialogResult = Respuesta
                f.Close()
            Else
                Dim propietario = f.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dim dialogo = If(propietario Is Nothing, Nothing, TryCast(propietario.GetValue(f), FileDialog))
                If dialogo IsNot Nothing Then
                    Dim campos = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    If RutaDialogo Is Nothing Then
                        CType(GetType(FileDialog).GetField("cancelButton", campos).GetValue(dialogo), Button).PerformClick()
                    Else
                        CType(GetType(FileDialog).GetField("fileNameComboBox", campos).GetValue(dialogo), ComboBox).Text = RutaDialogo
                        RutaDialogo = Nothing
                        CType(GetType(FileDialog).GetField("openSaveButton", campos).GetValue(dialogo), Button).PerformClick()
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>The file where the xdg-open put first in PATH by IniciarTrasLicencia writes what it is given to open (no test opens a real program).</summary>
    Public XdgOpen As String

    ''' <summary>
    ''' The program's start past the licence check: IniciarPrograma runs its first steps (folders),
    ''' stops at frmSerial without a key, and the steps after the check are taken here as
    ''' IniciarPrograma takes them. Then EvaluarArgumentos(argumento).
    ''' </summary>
    Public Sub IniciarTrasLicencia(Optional ByVal argumento As String = "/z")
        If XdgOpen Is Nothing Then
            Dim bin As String = CarpetaTemporal()
            File.WriteAllText(bin & "/xdg-open", "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" >> " & bin & "/args" & vbLf)
            Process.Start("chmod", "+x " & bin & "/xdg-open").WaitForExit()
            Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
            XdgOpen = bin & "/args"
        End If
        EnUI(Sub()
                 If Not iniciado Then
                     VER_NORNEDOR = "NORNEDOR 2017 v10.0"
                     VER_PREOC = "PREOC 2017"
                     version_parcial = "NORNEDOR 2017"
                     version_completa = "NORNEDOR 2017 v10.0"
                     Dim clave As String = GetSetting("NORNEDOR", "CfgUser", "v9Key", "")
                     SaveSetting("NORNEDOR", "CfgUser", "v9Key", "")
                     Try
                         IniciarPrograma()
                     Finally
                         SaveSetting("NORNEDOR", "CfgUser", "v9Key", clave)
                     End Try
                     Formas.frmSerial.Hide()
                     Dim dir As String = My.Application.Info.DirectoryPath
                     xp_pmt = New clsPMTv8(dir & "\Temp\xp.pm7", dir & "\Temp\xp.pm7")
                     null_pmt = New clsPMTv8(dir & "\Temp\db_null.pm7", dir & "\Temp\db_null.pm7")
                     null_pmt.SetBasePrecios(True)
                     simbolo_decimal = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                     separador_miles = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
                     GetType(clsPMTv8).Assembly.GetType("BrateTo.modKernel").GetMethod("CargarConfiguracionGeneral", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
                     iniciado = True
                 End If
                 EvaluarArgumentos(argumento)
             End Sub)
        Esperar(300)
    End Sub

    ''' <summary>A new folder for one test's files, under the system's temporary folder.</summary>
    Public Function CarpetaTemporal() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "brateto_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function
End Module
