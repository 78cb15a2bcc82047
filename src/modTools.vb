' Shared helpers for the whole program. They switch the main window and any open child forms off
' and back on around modal work, turn text into numbers using the global simbolo_decimal, and
' write log entries next to the open budget or into the application folder. They also take apart
' slash-delimited routes and pipe or backslash separated records, format and spell out amounts in
' Spanish, strip tags, check keys and show help tips. Forms are reached through their default
' instances and are always tested with isOpen first. The conversion helpers never throw: on
' failure they return 0 and report through AddLog, which itself swallows every error.
Imports System.IO
Imports System.Xml

Module modTools

    ''' <summary>
    ''' Pairs with ActivarEntorno. It disables the open grids, closes the long-text and notes
    ''' windows, and locks the main menu, toolbar, status bar, search box and clipboard items.
    ''' </summary>
    Public Sub DesactivarEntorno()
        Dim isform As Boolean
        DesactivarGrids()
        isform = isOpen("frmLongText")
        If isform Then frmLongText.Close()
        isform = isOpen("frmNotes")
        If isform Then frmNotes.Close()
        frmMain.msMainMenu.Enabled = False
        ' The toolbar's undo and redo state is copied into the menu items before tsBotones is
        ' disabled two lines down. ActivarEntorno resets every toolbar item and then copies these
        ' values back, so this copy is what carries the undo and redo state through the round
        ' trip.
        frmMain.mnuEditUndo.Enabled = frmMain.tsbDeshacer.Enabled
        frmMain.mnuEditRedo.Enabled = frmMain.tsbRehacer.Enabled
        frmMain.tsBotones.Enabled = False
        frmMain.ssBarraEstado.Enabled = False
        frmMain.tsBusqueda.Enabled = False
        frmMain.tbBusqueda.Enabled = False

        frmMain.mnuEditCut.Enabled = False
        frmMain.mnuEditCopy.Enabled = False
        frmMain.mnuEditPaste.Enabled = False

    End Sub

    ''' <summary>
    ''' Each form is tested with isOpen before it is touched, because referring to a closed form's
    ''' default instance would create it.
    ''' </summary>
    Public Sub DesactivarGrids()
        Dim isform As Boolean
        isform = isOpen("frmGrid1")
        If isform Then frmGrid1.Enabled = False
        isform = isOpen("frmGrid2")
        If isform Then frmGrid2.Enabled = False
        isform = isOpen("frmGridM")
        If isform Then frmGridM.Enabled = False
        isform = isOpen("frmGridC")
        If isform Then frmGridC.Enabled = False
        isform = isOpen("frmViewBase")
        If isform Then frmViewBase.Enabled = False
        isform = isOpen("frmSearch")
        If isform Then frmSearch.Enabled = False

    End Sub

    ''' <summary>
    ''' The menu, toolbar and status bar are always re-enabled. Search, the clipboard items and the
    ''' toolbar button reset happen only while frmGrid1 is open. Otherwise those keep the state
    ''' DesactivarEntorno left.
    ''' </summary>
    Public Sub ActivarEntorno()
        Dim i As Integer
        ActivarGrids()
        frmMain.msMainMenu.Enabled = True
        frmMain.tsBotones.Enabled = True
        frmMain.ssBarraEstado.Enabled = True
        If isOpen("frmGrid1") Then
            frmMain.tsBusqueda.Enabled = True
            frmMain.tbBusqueda.Enabled = True
            frmMain.mnuEditCut.Enabled = True
            frmMain.mnuEditCopy.Enabled = True
            frmMain.mnuEditPaste.Enabled = True

            For i = 0 To frmMain.tsBotones.Items.Count - 1
                frmMain.tsBotones.Items(i).Enabled = False
                frmMain.tsBotones.Items(i).Enabled = True
            Next
            frmMain.tsbDeshacer.Enabled = frmMain.mnuEditUndo.Enabled
            frmMain.tsbGuardar.Enabled = presupuesto_modificado
            frmMain.tsbRehacer.Enabled = frmMain.mnuEditRedo.Enabled

        End If

    End Sub

    ''' <summary>
    ''' Mirror of DesactivarGrids, and it checks the same six forms.
    ''' </summary>
    Public Sub ActivarGrids()
        Dim isform As Boolean
        isform = isOpen("frmGrid1")
        If isform Then frmGrid1.Enabled = True
        isform = isOpen("frmGrid2")
        If isform Then frmGrid2.Enabled = True
        isform = isOpen("frmGridM")
        If isform Then frmGridM.Enabled = True
        isform = isOpen("frmGridC")
        If isform Then frmGridC.Enabled = True
        isform = isOpen("frmViewBase")
        If isform Then frmViewBase.Enabled = True
        isform = isOpen("frmSearch")
        If isform Then frmSearch.Enabled = True
    End Sub

    ''' <summary>
    ''' Empty text, and Nothing, since VB's string equality treats Nothing as "", both become "0".
    ''' Otherwise the separators are rearranged so the one that simbolo_decimal names is the decimal
    ''' mark before CDec runs.
    ''' </summary>
    Public Function TDec(ByVal valor As String) As Decimal
        Dim txt As String
        Try
            If valor = "" Then
                valor = "0"
            End If

            ' Si hay puntos y comas, tenemos que asegurarnos que el último
            ' sea el decimal
            If valor.Contains(",") And valor.Contains(".") Then
                ' When both marks appear, the later one is taken as the decimal mark. With
                ' simbolo_decimal "," and "1,234.56" the comma comes first, so the marks are
                ' swapped. "_" is a placeholder so the two replacements don't undo each other:
                ' "1_234.56", then "1_234,56", then "1.234,56".
                If (simbolo_decimal = "." And valor.IndexOf(".") < valor.IndexOf(",")) _
                Or (simbolo_decimal = "," And valor.IndexOf(",") < valor.IndexOf(".")) Then
                    txt = valor.Replace(",", "_")
                    txt = txt.Replace(".", ",")
                    txt = txt.Replace("_", ".")
                    valor = txt
                End If
                'Si únicamente hay puntos, pero buscamos comas, reemplazamos
            ElseIf simbolo_decimal = "," And valor.Contains(".") Then
                txt = valor.Replace(".", ",")
                valor = txt
                'Si únicamente hay comas, pero buscamos puntos, reemplazamos
            ElseIf simbolo_decimal = "." And valor.Contains(",") Then
                txt = valor.Replace(",", ".")
                valor = txt
            End If
            TDec = CDec(valor)
        Catch ex As Exception
            TDec = 0
            AddLog("modTools.TDec: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Empty or Nothing gives 0. CInt parses the text as a number and rounds to even, so "2.5"
    ''' gives 2 and "3.5" gives 4. Text that won't parse, or that exceeds Int32, logs and returns 0.
    ''' </summary>
    Public Function TInt(ByVal valor As String) As Int32
        Try
            If valor = "" Then
                TInt = 0
            Else
                TInt = CInt(valor)
            End If
        Catch ex As Exception
            TInt = 0
            AddLog("modTools.TInt: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same rules as TInt, but the range is Int64.
    ''' </summary>
    Public Function TLng(ByVal valor As String) As Int64
        Try
            If valor = "" Then
                TLng = 0
            Else
                TLng = CLng(valor)
            End If
        Catch ex As Exception
            TLng = 0
            AddLog("modTools.TLng: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rounds toward positive infinity, so 2.1 gives 3 and -2.1 gives -2. A result outside Integer
    ''' range fails the conversion, is logged, and the function returns its default of 0.
    ''' </summary>
    Public Function Over(ByVal numero As Decimal) As Integer
        Try
            Over = System.Decimal.Ceiling(numero)
        Catch ex As Exception
            AddLog("modTools.Over: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rounds toward negative infinity, so 2.9 gives 2 and -2.1 gives -3. It uses the same overflow
    ''' handling as Over.
    ''' </summary>
    Public Function Floor(ByVal numero As Decimal) As Integer
        Try
            Floor = System.Decimal.Floor(numero)
        Catch ex As Exception
            AddLog("modTools.Over: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reports a grid inconsistency, appends it to the budget's log, then rebuilds the measurement
    ''' or certification lines grid from the row currently selected in frmGrid1. The empty Catch
    ''' means any failure silently ends the whole sequence.
    ''' </summary>
    Public Sub AddLogReload(ByVal rejilla As String, ByVal funcion As String, ByVal mensaje As String)
        Dim rutalog As String
        Dim file As System.IO.FileStream
        Dim stream As StreamWriter

        Dim id_linea_medicion As Int64
        Dim partida As clsPartida

        Try
            ' Only super-user builds, and try users outside automatic generation, see the message.
            ' Everyone else gets just the log line.
            If version_super_usuario Then
                MessageBox.Show(rejilla & "-" & funcion & "-" & mensaje & vbCrLf & _
                                "(se recargará la rejilla tras una comprobación)", _
                                "NORNEDOR - (Versión SUPER-USUARIO)" _
                                , MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf isTryUser And Not generando_automatico Then
                MessageBox.Show(rejilla & "-" & funcion & "-" & mensaje & vbCrLf & _
                                "(se recargará la rejilla tras una comprobación)", _
                                "NORNEDOR - (TRY-VERSION)" _
                                , MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
            ' Unlike AddLog, this always writes beside pmt.rutaOriginal, so it relies on a budget
            ' being loaded.
            rutalog = pmt.rutaOriginal & ".log"
            file = New System.IO.FileStream(rutalog, IO.FileMode.Append, IO.FileAccess.Write)

            stream = New StreamWriter(file)
            stream.WriteLine(Now & ":  " & mensaje)
            stream.Close()

            ' The lines grid is closed and its dataset cleared before the partida is checked
            ' again, so reopening starts from freshly rebuilt data.
            If rejilla = "frmGridM" Then
                frmGridM.Close()
                pmt.ClearDataSet("LineasMedicion")
                ' The idx value of the selected frmGrid1 row identifies the partida. 0 means no
                ' partida row is selected, so nothing is reopened.
                id_linea_medicion = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "idx")
                If id_linea_medicion = 0 Then Exit Sub
                If pmt.ExistePartida(id_linea_medicion) Then
                    partida = pmt.Partida(id_linea_medicion)
                    ' Only an "ok" result from the check reopens the grid. The cursor is placed on
                    ' cant_real before BajarNivel, while the certification branch below uses
                    ' cant_cert.
                    If partida.ComprobarLineasMedicion() = "ok" Then
                        frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols("cant_real").Index
                        frmGrid1.BajarNivel()
                    Else
                        MessageBox.Show("Error al visualizar las líneas de medición. Consulte al servicio técnico")
                    End If
                End If
            ElseIf rejilla = "frmGridC" Then
                frmGridC.Close()
                pmt.ClearDataSet("LineasCertificacion")
                id_linea_medicion = frmGrid1.FlexGrid.GetData(frmGrid1.FlexGrid.Row, "idx")
                If id_linea_medicion = 0 Then Exit Sub
                If pmt.ExistePartida(id_linea_medicion) Then
                    partida = pmt.Partida(id_linea_medicion)
                    If partida.ComprobarLineasCertificacion() = "ok" Then
                        frmGrid1.FlexGrid.Col = frmGrid1.FlexGrid.Cols("cant_cert").Index
                        frmGrid1.BajarNivel()
                    Else
                        MessageBox.Show("Error al visualizar las líneas de certificación. Consulte al servicio técnico")
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Message boxes depend on the build: developer builds show none, super-user builds always show
    ''' one, and try users see one unless generando_automatico is set. Every build then appends a
    ''' timestamped line.
    ''' </summary>
    Public Sub AddLog(ByVal mensaje As String)
        Dim file As System.IO.FileStream
        Dim strLogFile As String
        Dim stream As StreamWriter
        Try
            ' The empty branch deliberately suppresses the message box for developer builds. The
            ' log file is still written.
            If version_desarrolladores Then
            ElseIf version_super_usuario Then
                MessageBox.Show(mensaje, "NORNEDOR - (Versión SUPER-USUARIO)" _
                                , MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf isTryUser And Not generando_automatico Then
                MessageBox.Show(mensaje, "NORNEDOR - (TRY-VERSION)" _
                                , MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' With frmGrid1 open the log sits next to pmt.rutaOriginal; otherwise it goes to
            ' Temp\nornedor.log under the application folder.
            If isOpen("frmGrid1") Then
                strLogFile = pmt.rutaOriginal & ".log"
            Else
                strLogFile = My.Application.Info.DirectoryPath & "\Temp\nornedor.log"
            End If
            ' FileMode.Append creates the file when it is missing, but not a missing Temp folder.
            ' That exception falls into the empty Catch, so AddLog never throws to callers such as
            ' the T* converters' own Catch blocks.
            file = New System.IO.FileStream(strLogFile, IO.FileMode.Append, IO.FileAccess.Write)

            stream = New StreamWriter(file)
            stream.WriteLine(Now & ":  " & mensaje)
            stream.Close()
        Catch ex As Exception
            ' si el programa ha llegado hasta aquí, no hay nada más que hacer
        End Try

    End Sub

    ''' <summary>
    ''' Appends to the budget's ".inf" file without showing anything. Any failure, including no
    ''' budget path, is ignored.
    ''' </summary>
    Public Sub AddLogIntegridadPresupuesto(ByVal mensaje As String)

        Try

            Dim strLogFile As String = pmt.rutaOriginal & ".inf"
            Dim file As System.IO.FileStream = New System.IO.FileStream(strLogFile, IO.FileMode.Append, IO.FileAccess.Write)

            Dim stream As StreamWriter = New StreamWriter(file)
            stream.WriteLine(Now & ":  " & mensaje)
            stream.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes 300 numbered lines, for numero 401 to 700, to a fixed path. Each line holds the index
    ''' numero-400, a tab, and "BON" followed by two random characters, numero, and three more
    ''' random characters. For numero 401 the line is "1&lt;tab&gt;BON??401???".
    ''' </summary>
    Public Sub GenerarClavesBON()
        Dim rnd As New Random
        Dim numero As Integer
        Dim linea As String
        Dim subcodigo As String
        Dim ancho As Integer
        Dim alto As Integer
        Dim fondo As Integer
        Dim precio As String
        Dim unidad As String
        Dim costes As Integer

        Dim codigo1 As String
        Dim codigo2 As String
        Dim ruta As String = "C:\DALRODEX\claves_bon.txt"

        'Generar archivo nuevo de BON
        Dim file As System.IO.FileStream
        ' FileMode.Create truncates any existing file. The file is then reopened with Open, so
        ' writing starts on an empty file.
        file = New System.IO.FileStream(ruta, IO.FileMode.Create, IO.FileAccess.Write)
        file.Close()
        file = New System.IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Write)
        Dim stream As New StreamWriter(file, System.Text.Encoding.UTF8)

        'Inicializar correlativo
        numero = 401
        While numero <= 700
            'Inicializar componenetes de precio y unidad
            ancho = numero.ToString(0)
            alto = numero.ToString(1)
            fondo = numero.ToString(2)
            costes = numero.ToString(3)
            ' Random.Next's upper bound is exclusive, so these picks give digits 0 to 8 and
            ' letters A to Y.
            codigo1 = rnd.Next(0, 9) & Chr(Asc("A") + rnd.Next(0, 25))
            codigo2 = Chr(Asc("A") + rnd.Next(0, 25)) & rnd.Next(0, 9) & rnd.Next(0, 9)
            stream.WriteLine((numero - 400).ToString & vbTab & "BON" & codigo1 & numero & codigo2)
            numero += 1
        End While
        stream.Close()
        file.Close()
    End Sub

    ''' <summary>
    ''' Same layout as the BON list, for numero 2001 to 2300 with indexes 1 to 300. Here the
    ''' trailing character is a single letter computed from numero instead of drawn at random.
    ''' </summary>
    Public Sub GenerarClavesPLC()
        Dim numero As Integer
        Dim linea As String
        Dim ancho As Integer
        Dim alto As Integer
        Dim fondo As Integer
        Dim precio As String
        Dim unidad As String
        Dim costes As Integer
        Dim codigo As String
        Dim ruta As String = "C:\DALRODEX\claves_plc.txt"

        'Generar archivo nuevo de PLC
        Dim file As System.IO.FileStream
        file = New System.IO.FileStream(ruta, IO.FileMode.Create, IO.FileAccess.Write)
        file.Close()
        file = New System.IO.FileStream(ruta, IO.FileMode.Open, IO.FileAccess.Write)
        Dim stream As New StreamWriter(file, System.Text.Encoding.UTF8)

        'Inicializar correlativo
        numero = 2001
        While numero <= 2300
            'Inicializar componenetes de precio y unidad
            ancho = numero.ToString(0)
            alto = numero.ToString(1)
            fondo = numero.ToString(2)
            costes = numero.ToString(3)
            ' The expression is taken Mod 25 and added to "A", so the check letter always falls
            ' between A and Y.
            codigo = Chr(Asc("A") + ((2 * ancho) + alto + (3 * fondo) + (3 * costes ^ 3)) Mod 25)
            stream.WriteLine((numero - 2000).ToString & vbTab & "PLC" & numero & codigo)
            numero += 1
        End While
        stream.Close()
        file.Close()
    End Sub

    ''' <summary>
    ''' Takes five characters of the key as inputs, computes the full 16-character key they imply,
    ''' and accepts only when that equals the key exactly and the first input has the single
    ''' accepted value. Longer or shorter keys fail the comparison.
    ''' </summary>
    Public Function ClaveCorrecta(ByVal clave As String) As Boolean
        Dim a() As String
        Dim b As Int16
        Dim l1, l2, l3, l4, l5, l6, l7, l8, l9, l10, l11, l12 As String
        Dim n0, n1, n2, n3 As String
        Dim cadena_clave As String
        Dim p1, p2, p3, p4, prod As Int32

        Try
            ReDim a(11)
            If clave = "" Then
                ClaveCorrecta = False
                Exit Function
            End If
            'Montamos la cadena a partir de la clave
            For b = 0 To 11
                ' Mid is 1-based and returns "" past the end of the key. Asc("") then throws, so
                ' keys shorter than 11 characters end in the Catch and return False.
                a(b) = Mid(clave, b + 1, 1)
            Next
            'Necesitamos los siguientes elementos para su cálculo, recordemos que:
            'Letras van de A(65) hasta las Z(90)
            'Números van del 0(48) hasta el 9(57)
            p1 = Asc(a(0)) - 65
            p2 = Asc(a(3)) - 48
            p3 = Asc(a(5)) - 48
            p4 = Asc(a(8)) - 48
            prod = Asc(a(10)) - 48
            'Traduciendo a carácteres, tenemos que
            l1 = Chr(65 + p1)
            ' n0, n2 and n3 are numbers from 1 to 9 stored as strings, so each adds exactly one
            ' digit character to the rebuilt key.
            n0 = (4 * p1 ^ 2 + 3 * p2 + p3 + p4 + 2 * prod) Mod 9 + 1
            l2 = Chr(65 + (3 * p1 + p2 ^ 2 + 2 * p3 + p4 + 5 * prod ^ 2) Mod 25)
            n1 = Chr(48 + p2)
            n2 = ((p1 + 7 * p2 + 3 * p3 + p4 + 2 * prod) Mod 9) + 1
            l3 = Chr(48 + p3)
            l4 = Chr(65 + (7 * p1 + 6 * p3 + p4 + 2 * prod) Mod 25)
            n3 = (((p1 + 3 * p2) + p4 ^ 2 + 2 * prod ^ 2) Mod 9) + 1
            l5 = Chr(48 + p4)
            l6 = Chr(65 + (2 * p1 + p2 + 3 * p3 + 3 * p4 + 4 * prod) Mod 25)
            l7 = Chr(48 + prod)
            l8 = Chr(65 + (7 * p1 + 2 * p2 + p3 + 5 * prod) Mod 25)
            l9 = Chr(65 + (2 * p1 + p2 + 9 * p3 + 7 * p4 + 4 * prod) Mod 17)
            l10 = Chr(57 - (p3) + 1)
            l11 = Chr(57 - (prod) + 1)
            l12 = Chr(65 + (7 * p1 + 34 * p2 + p3 + 4 * prod) Mod 17)

            ' The five input characters come back at the positions they were read from, through
            ' l1, n1, l3, l5 and l7. The other eleven characters are fully determined by those
            ' five.
            cadena_clave =
               l1 & n0 & l2 _
             & n1 & n2 & l3 _
             & l4 & n3 & l5 _
             & l6 & l7 & l8 _
             & l9 & l10 & l11 _
             & l12

            ' A first character other than the single accepted one rejects the key before any
            ' comparison.
            If p1 <> 12 Then
                ClaveCorrecta = False
            Else
                ClaveCorrecta = cadena_clave = clave
            End If
        Catch ex As Exception
            AddLog("modTools.ClaveCorrecta: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' On Windows the file is opened through the shell with strParms and strDir. Elsewhere xdg-open
    ''' receives the quoted path after RutaLocal, and strParms and strDir are ignored. Failures are
    ''' logged, not thrown.
    ''' </summary>
    Public Sub Run_Explorer(ByRef strFilePath As String, Optional ByRef strParms As String = "", Optional ByRef strDir As String = "")
        ' Opens the file with its associated program (xdg-open outside Windows).
        Try
            If Path.DirectorySeparatorChar <> "\"c Then Process.Start(New ProcessStartInfo("xdg-open", Chr(34) & RutaLocal(strFilePath) & Chr(34)) With {.UseShellExecute = False}) : Exit Sub
            Process.Start(New ProcessStartInfo(strFilePath, strParms) With {.UseShellExecute = True, .WorkingDirectory = strDir})
        Catch ex As Exception
            AddLog("modTools.Run_Explorer: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Interaction.Shell as the program uses it. Outside Windows a command that starts the program's
    ''' own exe (a second instance with /w, /a, /s...) runs it under the mono that runs this one.
    ''' </summary>
    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim exe As String = Application.ExecutablePath
        ' Any command not starting with this executable's path, and every command on Windows, goes
        ' to Interaction.Shell unchanged.
        If Path.DirectorySeparatorChar = "\"c OrElse Not PathName.StartsWith(exe) Then Return Interaction.Shell(PathName, Style, Wait, Timeout)
        ' The host process's main module is started with the quoted exe path and the untouched
        ' rest of the command. exe & " /w x" becomes the arguments """exe"" /w x". Style is not
        ' applied on this path.
        Dim proceso As Process = Process.Start(Process.GetCurrentProcess.MainModule.FileName, Chr(34) & exe & Chr(34) & PathName.Substring(exe.Length))
        ' A negative Timeout waits up to Integer.MaxValue milliseconds. The result is the started
        ' process's Id, as with Interaction.Shell.
        If Wait Then proceso.WaitForExit(If(Timeout < 0, Integer.MaxValue, Timeout))
        Return proceso.Id
    End Function

    ''' <summary>
    ''' Folds "a.b.c" into a*100000 + b*10000 + c, so "3.2.15" gives 320015. Text with fewer than
    ''' two dots makes Substring throw, and the exception reaches the caller.
    ''' </summary>
    Function ValorVersion(ByVal ver As String) As Decimal
        Dim numero As String = ver
        ValorVersion = TDec(numero.Substring(0, numero.IndexOf("."))) * 100000
        numero = numero.Substring(numero.IndexOf(".") + 1)
        ValorVersion += TDec(numero.Substring(0, numero.IndexOf("."))) * 10000
        numero = numero.Substring(numero.IndexOf(".") + 1)
        ValorVersion += TDec(numero)

    End Function

    ''' <summary>
    ''' Routes have leading and trailing slashes. "/a/b/" gives "a". Nothing, "" and "/" give "/". A
    ''' route like "/a" has no second slash, so Substring(0, -1) throws to the caller.
    ''' </summary>
    Public Function GetFirstNode(ByVal ruta As String) As String
        If ruta Is Nothing Then
            Return "/"
        ElseIf ruta = "/" Or ruta = "" Then
            Return "/"
        Else
            Dim caminoRestante As String = ruta.Substring(1)
            GetFirstNode = caminoRestante.Substring(0, caminoRestante.IndexOf("/"))
        End If
    End Function

    ''' <summary>
    ''' Walks the route one segment at a time and keeps the last one. "/a/b/" gives "a" with "b/"
    ''' left, then "b" with "" left, so the result is "b". A segment without a closing slash makes
    ''' IndexOf return -1 and Substring throw.
    ''' </summary>
    Public Function GetLastNode(ByVal ruta As String) As String
        Dim caminoRestante As String
        Dim ultimoNodo As String
        If ruta Is Nothing Then
            Return "/"
        ElseIf ruta = "/" Or ruta = "" Then
            Return "/"
        Else
            caminoRestante = ruta.Substring(1)
            ultimoNodo = ""
            Do Until caminoRestante = ""
                ultimoNodo = caminoRestante.Substring(0, caminoRestante.IndexOf("/"))
                caminoRestante = caminoRestante.Substring(caminoRestante.IndexOf("/") + 1)
            Loop
            GetLastNode = ultimoNodo
        End If
    End Function

    ''' <summary>
    ''' Drops the trailing slash, then rebuilds everything up to the last remaining slash. "/a/b/"
    ''' becomes "/a/b", which collects "/" and "a/" to give "/a/". Empty or Nothing input fails and
    ''' returns "/".
    ''' </summary>
    Public Function GetLeftRoute(ByVal ruta As String) As String
        'Obtiene la ruta hasta la parte anterior del último nodo
        Try
            Dim leftRoute As String = ruta.Substring(0, ruta.Length - 1)
            Dim result As String = ""
            Do While leftRoute.Contains("/")
                result &= leftRoute.Substring(0, leftRoute.IndexOf("/") + 1)
                leftRoute = leftRoute.Substring(leftRoute.IndexOf("/") + 1)
            Loop
            Return result

        Catch ex As Exception
            AddLog("modTools.GetLeftRoute: " & ex.Message)
            Return "/"
        End Try
    End Function

    ''' <summary>
    ''' Skips the leading slash and returns everything from the next slash on. "/a/b/" gives "/b/"
    ''' and "/a/" gives "/". Without a second slash, Substring(-1) fails and "/" is returned.
    ''' </summary>
    Public Function GetRightRoute(ByVal ruta As String) As String
        'Obtiene la ruta a partir del segundo nodo
        Try
            Dim rightRoute As String = ruta.Substring(1)
            Return rightRoute.Substring(rightRoute.IndexOf("/"))

        Catch ex As Exception
            AddLog("modTools.GetRightRoute: " & ex.Message)
            Return "/"
        End Try
    End Function

    ''' <summary>
    ''' Halves round away from zero, so 2.345 to 2 places gives 2.35 and -2.345 gives -2.35.
    ''' </summary>
    Public Function RoundDec(ByVal numero As Decimal, ByVal decimales As Integer) As Decimal
        Return Decimal.Round(numero, decimales, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Counts the characters after simbolo_decimal in the culture-formatted Decimal. Decimal keeps
    ''' trailing zeros, so 1.50D gives 2 and 12.345D gives 3. If the culture's separator differs
    ''' from simbolo_decimal, the split finds nothing and the result is 0.
    ''' </summary>
    Public Function NumDec(ByVal numero As Decimal) As Integer
        Dim d() As String
        Try
            d = numero.ToString.Split(CChar(simbolo_decimal))
            If d.Length > 1 Then
                Return d(1).Length
            Else
                Return 0
            End If
        Catch ex As Exception
            AddLog("modTools.NumDec: " & ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Counts every slash, so "/a/b/" gives 3 and "/" gives 1. Nothing fails and returns 0.
    ''' </summary>
    Public Function GetProfRoute(ByVal ruta As String) As Integer
        ' devuelve el número de subniveles a partir del primero
        Dim n As Integer
        Dim i As Integer
        Try
            n = 0
            For i = 0 To ruta.Length - 1
                If ruta(i) = "/" Then
                    n += 1
                End If
            Next
            Return n
        Catch ex As Exception
            AddLog("modTools.GetProfRoute: " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Used together with GetRestoCampos to walk a pipe-separated record. "abc \t|def|" gives
    ''' "abc", with trailing tabs, CR, LF and spaces trimmed.
    ''' </summary>
    Public Function GetCampo(ByVal texto As String) As String
        Dim indice As Integer
        indice = texto.IndexOf("|")
        If indice <> -1 Then
            Return texto.Substring(0, indice).TrimEnd(vbTab, vbLf, vbCr, " "c)
        Else
            Return texto.TrimEnd(vbTab, vbLf, vbCr, " "c)
        End If
    End Function

    ''' <summary>
    ''' Text after the first pipe. "abc|def|" gives "def|", then "def|" gives "", so a loop ends
    ''' once the last field is consumed. A record without a pipe also gives "".
    ''' </summary>
    Public Function GetRestoCampos(ByVal texto As String) As String
        If texto.Contains("|") Then
            Return texto.Substring(texto.IndexOf("|") + 1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same as GetCampo, with a backslash as the subfield separator.
    ''' </summary>
    Public Function GetSubcampo(ByVal texto As String) As String
        Dim indice As Integer
        indice = texto.IndexOf("\")
        If indice <> -1 Then
            Return texto.Substring(0, indice).TrimEnd(vbTab, vbLf, vbCr, " "c)
        Else
            Return texto.TrimEnd(vbTab, vbLf, vbCr, " "c)
        End If
    End Function

    ''' <summary>
    ''' Same as GetRestoCampos, splitting on the first backslash.
    ''' </summary>
    Public Function GetRestoSubcampos(ByVal texto As String) As String
        If texto.Contains("\") Then
            Return texto.Substring(texto.IndexOf("\") + 1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Pads or truncates, never rounds, to two decimals using simbolo_decimal. With ",": "7" gives
    ''' "7,00", "1,5" gives "1,50" and "1,567" gives "1,56". Empty text gives "0.00" with a dot, and
    ''' non-numeric text is returned as it is.
    ''' </summary>
    Public Function Format2D(ByVal texto As String) As String
        If texto = "" Then
            Return "0.00"
        ElseIf IsNumeric(texto) Then
            If texto.Contains(simbolo_decimal) Then
                ' Appending "00" first guarantees two characters after the separator before the
                ' cut at its index+3.
                Return (texto & "00").Substring(0, texto.IndexOf(simbolo_decimal) + 3)
            Else
                Return texto & simbolo_decimal & "00"
            End If
        Else
            Return texto
        End If
    End Function

    ''' <summary>
    ''' Same scheme as Format2D with three decimals. "1,5" gives "1,500", and empty text gives
    ''' "0.000".
    ''' </summary>
    Public Function Format3D(ByVal texto As String) As String
        If texto = "" Then
            Return "0.000"
        ElseIf IsNumeric(texto) Then
            If texto.Contains(simbolo_decimal) Then
                Return (texto & "000").Substring(0, texto.IndexOf(simbolo_decimal) + 4)
            Else
                Return texto & simbolo_decimal & "000"
            End If
        Else
            Return texto
        End If
    End Function

    ''' <summary>
    ''' PadLeft never shortens, so "7" gives "007" and "1234" is returned whole.
    ''' </summary>
    Public Function Format3N(ByVal texto As String) As String
        Return texto.PadLeft(3, "0")
    End Function

    ''' <summary>
    ''' "42" gives "00042". Longer text is unchanged.
    ''' </summary>
    Public Function Format5N(ByVal texto As String) As String
        Return texto.PadLeft(5, "0")
    End Function

    ''' <summary>
    ''' Spells an amount in Spanish followed by the currency name. It recurses for millions,
    ''' thousands and cents. Negatives get "- " in front, and values of 10^12 and above become
    ''' "...". 1234.5 with "euros"/"euro" gives "mil doscientos treinta y cuatro euros con cincuenta
    ''' céntimos".
    ''' </summary>
    Function Alfanumerico(ByVal valor As Decimal, ByVal moneda_plural As String, ByVal moneda_singular As String) As String
        Dim cents, d1, d2, d3, d4, d5, d6, entero, primer_cent As Decimal
        Dim cad As Long
        Dim cadena As String
        Dim centimos As Decimal
        Try
            centimos = 0.0
            Select Case valor
                Case Is < 0
                    Return "- " & Alfanumerico(-valor, moneda_plural, moneda_singular)
                Case 0
                    cadena = "cero"
                Case Is < 1000000000000D

                    cadena = ""
                    ' CLng rounds, so any fractional part makes the two differ. centimos then
                    ' keeps only that fraction, for example 0.5 for 1234.5.
                    If valor <> CLng(valor) Then
                        centimos = valor - Math.Truncate(valor)
                    End If
                    cad = CLng(Math.Truncate(valor))       'entero
                    '********* millones *********
                    If cad > 999999 Then
                        ' The millions count is spelled by a recursive call with
                        ' "millones"/"millón", so 1000000 gives "un millón" and 3000000 gives
                        ' "tres millones".
                        primer_cent = Math.Truncate(CDec(cad) / 1000000)
                        cadena &= Alfanumerico(primer_cent, "millones", "millón") & " "
                        cad = cad Mod 1000000
                    End If
                    '********** miles ***********
                    If cad > 999 Then
                        cents = Math.Truncate(CDec(cad) / 1000)
                        ' The thousands count recurses with "mil" for both forms. A count of 1
                        ' gives plain "mil" through the singular branch below, instead of "un
                        ' mil".
                        cadena &= Alfanumerico(cents, "mil", "mil") & " "
                        cad = cad Mod 1000
                    End If
                    '********** cientos *********
                    cadena &= " " & Numero_a_Letra(CInt(cad))
                Case Else
                    cadena = "..."

            End Select
            ' valor is this call's own value, so a value from 1 up to but not including 2 replaces
            ' the spelled text. 1.5 euros gives "un euro con cincuenta céntimos", and a thousands
            ' count of 1 gives just "mil".
            If valor >= 1 And valor < 2 Then
                Select Case moneda_singular
                    Case "mil"
                        cadena = "mil"
                    Case Else
                        cadena = "un " & moneda_singular
                End Select
            Else
                cadena &= " " & moneda_plural
            End If
            If centimos <> 0 Then
                ' The fraction is scaled to a count of cents and spelled by recursion, so 0.05
                ' gives "cinco céntimos".
                cadena &= " con " & Alfanumerico(centimos * 100, "céntimos", "céntimo")
            End If
            ' The two Replace passes collapse runs of up to four spaces left by the joins.
            ' TrimStart removes the space placed before Numero_a_Letra's words.
            Return cadena.Replace("  ", " ").Replace("  ", " ").TrimStart()
        Catch ex As Exception
            AddLog("modTools.Alfanumerico: " & ex.Message)
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Spells 1 to 999 in Spanish using the short form "un". 0 gives "", because Alfanumerico
    ''' handles "cero" itself.
    ''' </summary>
    Function Numero_a_Letra(ByVal numero As Integer) As String
        Dim Numero_aConvertir, Cifra_aux As Integer
        Dim Letra As String = ""

        Numero_aConvertir = numero

        ' Strictly greater than 100, so exactly 100 is answered by "cien" below. 101 gives "ciento
        ' un" and 234 gives "doscientos treinta y cuatro".
        If Numero_aConvertir > 100 Then
            Cifra_aux = Numero_aConvertir \ 100
            Select Case Cifra_aux
                Case 9
                    Letra = "novecientos "
                Case 8
                    Letra = "ochocientos "
                Case 7
                    Letra = "setecientos "
                Case 6
                    Letra = "seiscientos "
                Case 5
                    Letra = "quinientos "
                Case 4
                    Letra = "cuatrocientos "
                Case 3
                    Letra = "trescientos "
                Case 2
                    Letra = "doscientos "
                Case 1
                    Letra = "ciento "
            End Select
            Numero_aConvertir = Numero_aConvertir Mod 100
        End If

        If numero = 100 Then
            Return "cien"
        End If

        ' 11 to 15 have their own words and take no units.
        If Numero_aConvertir > 10 And Numero_aConvertir < 16 Then
            Select Case Numero_aConvertir
                Case 15
                    Letra &= "quince"
                Case 14
                    Letra &= "catorce"
                Case 13
                    Letra &= "trece"
                Case 12
                    Letra &= "doce"
                Case 11
                    Letra &= "once"
            End Select
        ElseIf Numero_aConvertir Mod 10 = 0 Then
            Select Case Numero_aConvertir
                Case 90
                    Letra &= "noventa"
                Case 80
                    Letra &= "ochenta"
                Case 70
                    Letra &= "setenta"
                Case 60
                    Letra &= "sesenta"
                Case 50
                    Letra &= "cincuenta"
                Case 40
                    Letra &= "cuarenta"
                Case 30
                    Letra &= "treinta"
                Case 20
                    Letra &= "veinte"
                Case 10
                    Letra &= "diez"
                Case 0
            End Select
        Else
            ' 16 to 19 and 21 to 29 are written as single words, so 17 gives "diecisiete" and 23
            ' gives "veintitres". 31 and above use "y", so 45 gives "cuarenta y cinco".
            If Numero_aConvertir > 15 Then
                Cifra_aux = Numero_aConvertir \ 10
                Select Case Cifra_aux
                    Case 9
                        Letra &= "noventa y "
                    Case 8
                        Letra &= "ochenta y "
                    Case 7
                        Letra &= "setenta y "
                    Case 6
                        Letra &= "sesenta y "
                    Case 5
                        Letra &= "cincuenta y "
                    Case 4
                        Letra &= "cuarenta y "
                    Case 3
                        Letra &= "treinta y "
                    Case 2
                        Letra &= "veinti"
                    Case 1
                        Letra &= "dieci"
                    Case 0

                End Select
                Numero_aConvertir = Numero_aConvertir Mod 10
            End If
            Select Case Numero_aConvertir
                Case 9
                    Letra &= "nueve"
                Case 8
                    Letra &= "ocho"
                Case 7
                    Letra &= "siete"
                Case 6
                    Letra &= "seis"
                Case 5
                    Letra &= "cinco"
                Case 4
                    Letra &= "cuatro"
                Case 3
                    Letra &= "tres"
                Case 2
                    Letra &= "dos"
                Case 1
                    Letra &= "un"
                Case 0
            End Select
        End If
        Return Letra
    End Function

    Function HTMLdecode(ByVal texto As String) As String
        Dim txt As String
        txt = texto
        ' Only the listed entities, "<CR>" and "%20" are converted. Anything else passes through
        ' untouched.
        txt = Replace(txt, "&lt;", "<")
        txt = Replace(txt, "&gt;", ">")
        txt = Replace(txt, "<CR>", vbCrLf)
        txt = Replace(txt, "&#171;", "«")
        txt = Replace(txt, "&#187;", "»")
        txt = Replace(txt, "&#8364;", "€")
        txt = Replace(txt, "&#225;", "á")
        txt = Replace(txt, "&#233;", "é")
        txt = Replace(txt, "&#237;", "í")
        txt = Replace(txt, "&#243;", "ó")
        txt = Replace(txt, "&#250;", "ú")
        txt = Replace(txt, "&#191;", "¿")
        txt = Replace(txt, "&#193;", "Á")
        txt = Replace(txt, "&#201;", "É")
        txt = Replace(txt, "&#205;", "Í")
        txt = Replace(txt, "&#211;", "Ó")
        txt = Replace(txt, "&#218;", "Ú")
        txt = Replace(txt, "&#183;", "·")
        txt = Replace(txt, "%20", " ")
        txt = Replace(txt, "&#231;", "ç")
        txt = Replace(txt, "&#199;", "Ç")
        txt = Replace(txt, "&quot;", Chr(34))
        ' "&amp;" is decoded after the other entities, so "&amp;lt;" ends up as the literal "&lt;"
        ' rather than "<".
        txt = Replace(txt, "&amp;", "&")
        HTMLdecode = txt
    End Function

    ''' <summary>
    ''' Percent-encodes spaces and the listed accented letters, not HTML entities. HTMLdecode
    ''' reverses only the "%20" of these.
    ''' </summary>
    Function HTMLencode(ByVal texto As String) As String
        Dim txt As String
        txt = texto
        txt = txt.Replace(" ", "%20")
        txt = txt.Replace("á", "%E1") 'á
        txt = txt.Replace("é", "%E9") 'é
        txt = txt.Replace("í", "%ED") 'í
        txt = txt.Replace("ó", "%F3") 'ó
        txt = txt.Replace("ú", "%FA") 'ú
        txt = txt.Replace("ñ", "%F1") 'ñ
        txt = txt.Replace("Á", "%C1") 'Á
        txt = txt.Replace("É", "%C9") 'É
        txt = txt.Replace("Í", "%CD") 'Í
        txt = txt.Replace("Ó", "%D3") 'Ó
        txt = txt.Replace("Ú", "%DA") 'Ú
        txt = txt.Replace("Ñ", "%D1") 'Ñ
        HTMLencode = txt
    End Function

    ''' <summary>
    ''' Uppercases the text inside each "&lt;...&gt;" pair and leaves the rest. "ver &lt;abc&gt; y
    ''' &lt;de&gt;" gives "ver &lt;ABC&gt; y &lt;DE&gt;". The remainder from each "&gt;" is handled
    ''' by recursion. A "&lt;" without a closing "&gt;" leaves the remaining text unchanged.
    ''' </summary>
    Function CapitalizarCodigos(ByVal expresion As String) As String
        Dim primera_parte As String
        Dim inc_codigo As String
        Dim ultima_parte As String
        Dim txt As String = expresion
        If Not txt.Contains("<") Then Return expresion
        ultima_parte = txt.Substring(0, txt.IndexOf("<") + 1)
        txt = txt.Substring(txt.IndexOf("<") + 1)
        If txt.Contains(">") Then
            primera_parte = txt.Substring(0, txt.IndexOf(">")).ToUpper
            inc_codigo = CapitalizarCodigos(txt.Substring(txt.IndexOf(">")))
            Return ultima_parte & primera_parte & inc_codigo
        Else
            Return expresion
        End If
    End Function

    ''' <summary>
    ''' Two decompositions of the concept with the given code match when they have the same number
    ''' of children, the same child codes in the same order, and equal cant_real for every child
    ''' that is not a percentage. Any exception is logged and gives the default result False.
    ''' </summary>
    Function esIgualDescomposicion(ByRef pmt_origen As clsPMTv8, ByRef pmt_destino As clsPMTv8, _
                                   ByVal codigo As String) As Boolean
        Dim descomp_o As clsDescomposicion
        Dim descomp_d As clsDescomposicion
        Dim cant_o As Decimal
        Dim cant_d As Decimal

        Dim codigo_o As String
        Dim codigo_d As String
        Dim concepto_o As clsConcepto
        Dim concepto_d As clsConcepto

        Dim diferentes As Boolean
        Dim id_concepto_origen As Int64
        Dim id_concepto_destino As Int64
        Dim i As Integer

        Try
            descomp_o = pmt_origen.Concepto(codigo).Descomposicion
            descomp_d = pmt_destino.Concepto(codigo).Descomposicion
            If descomp_o.numeroHijos <> descomp_d.numeroHijos Then
                esIgualDescomposicion = False
            Else
                diferentes = False
                i = 0
                ' The loop stops at the first difference. Children in a different order count as
                ' different.
                Do While i < descomp_o.numeroHijos And Not diferentes
                    id_concepto_origen = descomp_o.data_view(i)("hijo")
                    concepto_o = pmt_origen.Concepto(id_concepto_origen)
                    codigo_o = concepto_o.GetDataCodigo
                    id_concepto_destino = descomp_d.data_view(i)("hijo")
                    concepto_d = pmt_destino.Concepto(id_concepto_destino)
                    codigo_d = concepto_d.GetDataCodigo
                    If codigo_o <> codigo_d Then
                        diferentes = True
                    ElseIf Not concepto_o.esPorcentaje Then
                        cant_o = TDec(descomp_o.data_view(i)("cant_real").ToString)
                        cant_d = TDec(descomp_d.data_view(i)("cant_real").ToString)
                        diferentes = cant_o <> cant_d
                    End If
                    i += 1
                Loop
                esIgualDescomposicion = Not diferentes
            End If
        Catch ex As Exception
            AddLog("modTools.esIgualDescomposicion: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Only the first occurrence is examined, and the start and end of the text count as spaces. In
    ''' "subtotal total" the match for "total" at index 3 follows "b", so the result is False.
    ''' </summary>
    Function ContienePalabraCompleta(ByVal texto As String, ByVal palabra As String) As Boolean
        Dim letra_antes, letra_despues As String
        Dim posicion_inicial As Integer
        Dim posicion_final As Integer

        If texto Is Nothing Then Return False
        If texto.Contains(palabra) Then
            posicion_inicial = texto.IndexOf(palabra)
            posicion_final = posicion_inicial + palabra.Length
            If posicion_inicial = 0 Then
                letra_antes = " "
            Else
                letra_antes = texto.Substring(posicion_inicial - 1, 1)
            End If
            If posicion_final = texto.Length Then
                letra_despues = " "
            Else
                letra_despues = texto.Substring(posicion_final, 1)
            End If

            Return " .,\@/¿?()<>[]-*:¡!&+;""".Contains(letra_antes) And _
                   " .,\@/¿?()<>[]-*:¡!&+;""".Contains(letra_despues)
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' The limit is 99,999,999,999,999. Anything above it shows a message and returns True;
    ''' otherwise the result is False.
    ''' </summary>
    ''' <summary>Whether a listing's start page is a number that CInt can take.</summary>
    Function esValidaPagina(ByVal pagina As String) As Boolean
        ' AndAlso keeps CDbl from seeing text IsNumeric rejects. "12.4" rounds to 12 and passes,
        ' while "3000000000" and "-3000000000" fail.
        Return IsNumeric(pagina) AndAlso Math.Abs(Math.Round(CDbl(pagina))) <= Integer.MaxValue
    End Function

    Function isOverFlow(ByVal valor As Decimal) As Boolean
        ' The test is strict, so the limit itself passes. Smaller values reach End Function
        ' without a Return and give the Boolean default False.
        If valor > 99999999999999D Then
            MessageBox.Show("Valor demasiado grande", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows a help tip from Ayuda\msgTT.xml at most once per session and for a limited number of
    ''' sessions. Both are tracked in the NORNEDOR\Ayuda settings.
    ''' </summary>
    Public Sub SetToolTip(ByVal id_msg As String)
        Dim apariciones As Integer
        Dim ancho As String
        Dim largo As String
        Dim num_msg As Integer
        Dim id_session_participacion_anterior As Int64
        Dim texto_msg As String
        Dim segundos_msg As Integer
        Dim titulo_msg As String
        Dim tipo_msg As String
        Dim msg As XmlElement
        Try
            ' Setting mostrarAyuda to "False" turns off every tip.
            If GetSetting("NORNEDOR", "Ayuda", "mostrarAyuda", "True") = "False" Then
                Exit Sub
            End If
            ' The countTT_<id>_S setting holds the last session that processed this tip. It is
            ' written before the message is even looked up, so a second call in the same session
            ' exits even if nothing was shown.
            id_session_participacion_anterior = GetSetting("NORNEDOR", "Ayuda", "countTT_" & id_msg & "_S", "0")
            If id_session_participacion_anterior = id_session Then
                Exit Sub
            Else
                SaveSetting("NORNEDOR", "Ayuda", "countTT_" & id_msg & "_S", id_session.ToString)
                ' The remaining-count setting starts at 8 for a tip never shown.
                num_msg = GetSetting("NORNEDOR", "Ayuda", "countTT_" & id_msg, "8")

                msg = GetMsg(id_msg)
                If msg Is Nothing Then Exit Sub
                If num_msg > 0 Then
                    ' GetAttribute returns "" for a missing attribute, and converting "" to
                    ' Integer throws. A tip without numeric apariciones or segundos is logged and
                    ' not shown, but its session marker is already saved.
                    apariciones = msg.GetAttribute("apariciones").ToString
                    texto_msg = msg.GetAttribute("texto").ToString
                    ' Removes the layout whitespace from the XML text and turns each "[=]" into a
                    ' line break.
                    texto_msg = texto_msg.Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "").Replace("[=]", Chr(13) & Chr(10))
                    segundos_msg = msg.GetAttribute("segundos").ToString
                    titulo_msg = msg.GetAttribute("titulo").ToString
                    tipo_msg = msg.GetAttribute("tipo").ToString
                    ancho = msg.GetAttribute("ancho").ToString
                    largo = msg.GetAttribute("largo").ToString

                    frmAyuda.Show()
                    frmAyuda.Label1.Text = texto_msg
                    frmAyuda.Text = titulo_msg
                    ' The stored count is capped by apariciones before being decremented. With the
                    ' default 8 and apariciones 3, the saved values go 2, 1, 0, so the tip appears
                    ' in three sessions.
                    If apariciones < num_msg Then
                        num_msg = apariciones
                    End If
                    SaveSetting("NORNEDOR", "Ayuda", "countTT_" & id_msg, (num_msg - 1).ToString)
                End If
            End If
        Catch ex As Exception
            AddLog("modTools.SetToolTip: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the XML file on every call and returns the first mensaje element whose id matches.
    ''' Returns Nothing when there is no match, or after logging a load failure.
    ''' </summary>
    Public Function GetMsg(ByVal id_msg As String) As XmlElement
        Try
            Dim doc As New XmlDocument
            doc.Load(RutaLocal(My.Application.Info.DirectoryPath & "\Ayuda\msgTT.xml"))
            Dim mensajes As XmlNodeList = doc.GetElementsByTagName("mensaje")

            Dim msg As XmlElement
            For Each msg In mensajes
                If msg.GetAttribute("id").ToString = id_msg Then
                    Return msg
                End If
            Next
            Return Nothing
        Catch ex As Exception
            AddLog("modTools.GetMsg: " & ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function DateToString(ByVal fecha As Date) As String
        ' Comparing with Nothing tests for Date's default value, which gives "". Otherwise the
        ' result is day/month/year, with day and month padded to two digits, whatever the culture.
        If fecha = Nothing Then Return ""
        Return fecha.Day.ToString.PadLeft(2, "0") & "/" & _
               fecha.Month.ToString.PadLeft(2, "0") & "/" & _
               fecha.Year.ToString.PadLeft(4, "0")
    End Function

    ''' <summary>
    ''' Accepts uppercase letters followed by digits, such as "B7". "7", "B", "b7" and "B7C" fail
    ''' and show the format message. Empty text skips both loops and returns True without a message.
    ''' </summary>
    Public Function esValidaCelda(ByVal celda As String) As Boolean
        Dim letra, numero As String
        Dim T_Letras, T_Numeros As String
        esValidaCelda = True
        'Revisamos las letras
        T_Letras = ""
        ' The letter loop stops at the first non-letter. If no letter came before it, the cell is
        ' rejected.
        While celda <> ""
            letra = celda(0)
            If Asc(letra) >= 65 And Asc(letra) <= 90 Then
                T_Letras &= letra
            Else
                If T_Letras = "" Then
                    esValidaCelda = False
                    Exit While
                ElseIf celda = "" Then
                    esValidaCelda = False
                    Exit While
                End If
                Exit While
            End If
            celda = celda.Substring(1)
        End While
        'Revisamos los números
        T_Numeros = ""
        While celda <> ""
            letra = celda(0)
            If Asc(letra) >= 48 And Asc(letra) <= 57 Then
                T_Numeros &= letra
            Else
                esValidaCelda = False
                Exit While
            End If
            celda = celda.Substring(1)
        End While
        ' Letters with no digits after them are rejected. This check is skipped when there are no
        ' letters, which is how empty text stays valid.
        If T_Numeros = "" And T_Letras <> "" Then esValidaCelda = False

        If esValidaCelda = False Then
            MessageBox.Show("Error en los datos introducidos, " & _
                            "recuerde que las celdas tienen el formato" & Chr(13) & Chr(10) & _
                            "(columna)(fila), por ejemplo: B7", _
                            "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Function

    Public Sub SetTextClipboard(ByVal valor As String)
        ' Clipboard.SetText throws on empty or null text. VB's = also treats Nothing as "", so
        ' this first test already covers both.
        If valor = "" Then Exit Sub
        If IsNothing(valor) Then Exit Sub
        Clipboard.SetText(valor)
    End Sub

    ''' <summary>
    ''' Turns "&lt;br&gt;" into CRLF, then removes every "&lt;...&gt;" span, so
    ''' "a&lt;b&gt;x&lt;/b&gt;" gives "ax". The "&lt;br&gt;" match is case-sensitive. Nothing fails
    ''' and returns "".
    ''' </summary>
    Public Function TextoPlano(ByVal texto_con_etiquetas As String) As String
        Dim primer_corchete, ultimo_corchete As Integer
        Dim textoTrabajo As String
        Dim textoSalida As String
        Try
            textoTrabajo = texto_con_etiquetas.Replace("<br>", Chr(13) & Chr(10))
            textoSalida = ""
            Do While textoTrabajo.Contains("<")
                primer_corchete = textoTrabajo.IndexOf("<")
                textoSalida &= textoTrabajo.Substring(0, primer_corchete)
                textoTrabajo = textoTrabajo.Substring(primer_corchete)
                ultimo_corchete = textoTrabajo.IndexOf(">") + 1
                ' A "<" with no ">" after it stops the loop. The rest of the text, starting at
                ' that "<", is kept as it is.
                If ultimo_corchete = 0 Then Exit Do
                textoTrabajo = textoTrabajo.Substring(ultimo_corchete)
            Loop
            textoSalida &= textoTrabajo
            Return textoSalida
        Catch ex As Exception
            AddLog("modTools.TextoPlano: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Removes "&lt;/font&gt;" and every "&lt;font ...&gt;" opening tag and leaves other tags, so
    ''' "&lt;b&gt;&lt;font color=red&gt;x&lt;/font&gt;&lt;/b&gt;" gives "&lt;b&gt;x&lt;/b&gt;".
    ''' </summary>
    Public Function TextoSinFonts(ByVal texto_con_fonts As String) As String
        Dim primer_corchete, ultimo_corchete As Integer
        Dim textoTrabajo As String
        Dim textoSalida As String
        Try
            textoTrabajo = texto_con_fonts.Replace("</font>", "")
            textoSalida = ""
            Do While textoTrabajo.Contains("<font")
                primer_corchete = textoTrabajo.IndexOf("<font")
                textoSalida &= textoTrabajo.Substring(0, primer_corchete)
                textoTrabajo = textoTrabajo.Substring(primer_corchete)
                ultimo_corchete = textoTrabajo.IndexOf(">") + 1
                If ultimo_corchete = 0 Then Exit Do
                textoTrabajo = textoTrabajo.Substring(ultimo_corchete)
            Loop
            textoSalida &= textoTrabajo
            Return textoSalida
        Catch ex As Exception
            AddLog("modTools.TextoSinFonts: " & ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Matches by each open form's Name property. The False result comes from the default set at
    ''' the start when no form matches.
    ''' </summary>
    Public Function isOpen(ByVal nombre_form As String) As Boolean
        Dim i As Integer
        isOpen = False
        For i = 0 To My.Application.OpenForms.Count - 1
            If My.Application.OpenForms.Item(i).Name = nombre_form Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Produces "yyyy-MM-dd HH:mm:ss" on a 24-hour clock whatever the culture. Only month, day and
    ''' time parts are padded.
    ''' </summary>
    Public Function FormatFechaSQL(ByVal fecha As DateTime) As String
        Return fecha.Year & "-" & Format(fecha.Month, "00") & "-" & Format(fecha.Day, "00") & " " & _
               Format(fecha.Hour, "00") & ":" & Format(fecha.Minute, "00") & ":" & Format(fecha.Second, "00")
    End Function

    Public Function TLeft(ByVal texto As String, ByVal longitud As Integer) As String
        Try
            ' Text shorter than longitud is returned whole. A negative longitud or Nothing throws,
            ' and the Catch returns the input unchanged.
            Return texto.Substring(0, Math.Min(longitud, texto.Length))
        Catch ex As Exception
            Return texto
        End Try
    End Function

End Module
