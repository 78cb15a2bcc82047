Option Explicit On

Imports System.Runtime.InteropServices

Module modDLLs

    ''' <summary>
    ''' Each delegate describes one native export's signature so that
    ''' Marshal.GetDelegateForFunctionPointer can build a callable wrapper for it. The parameter and
    ''' return types must match what the export expects, because arguments are marshalled exactly as
    ''' declared. Some delegates are reused for other exports with the same shape: SelfBdcLee serves
    ''' BdcFamilia, and SelfBdcCalcula serves BdcValida.
    ''' </summary>
    Private Delegate Function SelfBdcCalcula(ByVal h As IntPtr, ByVal opcl As IntPtr) As Integer
    Private Delegate Function SelfBdcCierra(ByVal h As IntPtr) As Integer
    Private Delegate Function SelfBdcClaves(ByVal h As IntPtr) As IntPtr
    Private Delegate Function SelfBdcCodificacion() As Integer
    Private Delegate Function SelfBdcCodigo(ByVal h As IntPtr) As IntPtr
    Private Delegate Function SelfBdcComentario(ByVal h As IntPtr) As IntPtr
    Private Delegate Function SelfBdcComercCodigo(ByVal h As IntPtr, ByVal comerc As Integer, ByRef codigo_archivo As IntPtr, ByRef codigo_entidad As IntPtr, ByRef codigo_conceptos As IntPtr) As Boolean
    Private Delegate Function SelfBdcComercNumero(ByVal h As IntPtr, ByVal codigo_raiz_BD As IntPtr) As IntPtr
    Private Delegate Function SelfBdcDecodifica(ByVal cod As IntPtr, ByVal opcl As IntPtr) As IntPtr
    Private Delegate Function SelfBdcDesCodigo(ByVal h As IntPtr, ByVal des As Integer) As IntPtr
    Private Delegate Function SelfBdcDesNumero(ByVal h As IntPtr) As Integer
    Private Delegate Function SelfBdcDocCodigo(ByVal h As IntPtr, ByVal num As Integer, ByRef tipo As Integer, ByRef archivo As IntPtr, ByRef descripcion As IntPtr) As Boolean
    Private Delegate Function SelfBdcDocNumero(ByVal h As IntPtr) As Integer
    Private Delegate Function SelfBdcError(ByVal h As IntPtr, ByRef err As IntPtr) As Integer
    Private Delegate Function SelfBdcFactor(ByVal h As IntPtr, ByVal des As Integer, ByVal factor As IntPtr) As Integer
    Private Delegate Function SelfBdcFamilia(ByVal cod As IntPtr) As IntPtr
    Private Delegate Function SelfBdcFecha() As IntPtr

    Private Delegate Function SelfBdcGloCalcula(ByVal opcl As IntPtr) As Boolean
    Private Delegate Function SelfBdcGloError(ByRef err As IntPtr) As Integer
    Private Delegate Function SelfBdcGloOpcNumero(ByVal par As Integer) As Integer
    Private Delegate Function SelfBdcGloOpcRotulo(ByVal par As Integer, ByVal opc As Integer) As IntPtr
    Private Delegate Function SelfBdcGloParNumero() As Integer
    Private Delegate Function SelfBdcGloParRotulo(ByVal par As Integer) As IntPtr
    Private Delegate Function SelfBdcInValidos(ByVal h As IntPtr, ByRef opcl As IntPtr) As Integer

    Private Delegate Function SelfBdcLee(ByVal h As IntPtr) As IntPtr
    Private Delegate Function SelfBdcOpcNumero(ByVal h As IntPtr, ByVal par As Integer) As Integer
    Private Delegate Function SelfBdcOpcRotulo(ByVal h As IntPtr, ByVal par As Integer, ByVal opc As Integer) As IntPtr
    Private Delegate Function SelfBdcParNumero(ByVal h As IntPtr) As Integer
    Private Delegate Function SelfBdcParRotulo(ByVal h As IntPtr, ByVal y As Integer) As IntPtr
    Private Delegate Function SelfBdcParrafo(ByVal h As IntPtr, ByVal formato As Integer, ByVal tipo As Integer, ByVal seccion As IntPtr, ByVal ambito As IntPtr) As IntPtr
    Private Delegate Function SelfBdcPliego(ByVal h As IntPtr, ByVal formato As Integer, ByVal tipo As Integer, ByVal seccion As IntPtr, ByVal ambito As IntPtr) As IntPtr
    Private Delegate Function SelfBdcPrecio(ByVal h As IntPtr, ByVal pre As IntPtr) As Integer

    Private Delegate Function SelfBdcRendimiento(ByVal h As IntPtr, ByVal des As Integer, ByVal ren As IntPtr) As Boolean
    Private Delegate Function SelfBdcResumen(ByVal h As IntPtr) As IntPtr

    Private Delegate Function SelfBdcTexParrafo(ByVal formato As Integer, ByVal cod_parrafo As IntPtr) As IntPtr
    Private Delegate Function SelfBdcTexto(ByVal h As IntPtr) As IntPtr
    Private Delegate Function SelfBdcTipo(ByVal h As IntPtr) As IntPtr
    Private Delegate Sub SelfBdcTipoDescripcion(ByVal h As IntPtr)
    Private Delegate Function SelfBdcTipoPliego() As Integer
    Private Delegate Function SelfBdcUnidad(ByVal h As IntPtr) As IntPtr
    Private Delegate Function SelfBdcValida(ByVal h As IntPtr, ByVal opcl As IntPtr) As Boolean
    Private Delegate Function SelfBdcValidos(ByVal h As IntPtr, ByRef opcl As IntPtr) As Integer

    ''' <summary>
    ''' Signature used by DllRegister for the DllRegisterServer export, which takes no arguments and
    ''' returns a status code.
    ''' </summary>
    Private Delegate Function DllSelfRegister() As Integer    '32 bits

    ''' <summary>
    ''' These kernel32 imports carry module handles and function addresses as Integer. API_Function
    ''' and ApiInvoke wrap each address in a new IntPtr before turning it into a delegate. Declare
    ''' Auto picks the character set used for the library path.
    ''' </summary>
    Private Declare Auto Function LoadLibrary Lib "kernel32" (ByVal LibFilePath As String) As Integer
    ''' <summary>
    ''' Without Auto, Declare marshals ProcName as ANSI, which matches GetProcAddress, since export
    ''' names are looked up only in ANSI form.
    ''' </summary>
    Private Declare Function GetProcAddress Lib "kernel32" (ByVal ModuleHandle As Integer, ByVal ProcName As String) As Integer
    Private Declare Function FreeLibrary Lib "kernel32" (ByVal ModuleHandle As Integer) As Integer

    ''' <summary>
    ''' Shared handle that OpenDLL sets, API_Function uses on every BDC_ call, and CloseDLL
    ''' releases. Every BDC_ function therefore needs OpenDLL to have run and CloseDLL not yet to
    ''' have run. CloseDLL leaves the old value in place.
    ''' </summary>
    Public ModuleHandle As Integer
    ''' <summary>
    ''' Path of the library that OpenDLL loads, read from the project data. Inside ApiInvoke, the
    ''' parameter of the same name hides this field.
    ''' </summary>
    Public LibFilePath As String


#Region "DLL Control"
    ''' <summary>
    ''' Text form of the integer returned by BdcCodificacion, refreshed each time OpenDLL loads the
    ''' library.
    ''' </summary>
    Public codificacion_dll As String

    ''' <summary>
    ''' Loads the given file on its own, calls its DllRegisterServer export with no arguments and
    ''' unloads it again. Returns True only when the export returns 0. It never touches
    ''' ModuleHandle, so it works whether or not OpenDLL has been called.
    ''' </summary>
    Public Function DllRegister(ByVal strFileName As String) As Boolean '32 bits DLL registering
        ' Nothing as the argument array suits DynamicInvoke on a delegate with no parameters.
        Dim args() As Object = Nothing 'Methods with no parameters
        DllRegister = (CInt(ApiInvoke(strFileName, "DllRegisterServer", GetType(DllSelfRegister), args)) = 0) 'Invoking the DllSelfRegister method 
        'OK (i.e. *DllRegister* was properly self-registered) 
    End Function

    '============================================================================
    ' Invokes an API function pointer from a DLL referenceing by LibFilePath
    '============================================================================
    Private Function ApiInvoke(ByVal LibFilePath As String, ByVal MethodName As String, ByVal DelegateFunctionType As System.Type, ByVal args() As Object) As Object
        ' Each call does its own LoadLibrary and FreeLibrary pair, so nothing stays loaded
        ' afterwards and only the returned value survives. This suits exports that return a plain
        ' value, such as the status code of DllRegisterServer.
        Dim libHandle As Int32
        Dim funcAddr As Int32
        libHandle = LoadLibrary(LibFilePath) 'load DLL on demand
        ' A missing export gives a zero address. GetDelegateForFunctionPointer throws
        ' ArgumentNullException for a zero address, and DllRegister lets that exception reach its
        ' caller.
        funcAddr = GetProcAddress(libHandle, MethodName) 'get ptr to method
        ApiInvoke = Marshal.GetDelegateForFunctionPointer(New IntPtr(funcAddr), DelegateFunctionType).DynamicInvoke(args)
        FreeLibrary(libHandle) 'free DLL
    End Function

    '============================================================================
    ' Invokes an API function pointer from the context of current DLL
    '============================================================================
    Private Function API_Function(ByVal MethodName As String, ByVal DelegateFunctionType As System.Type, ByVal args() As Object) As Object
        ' The export is looked up by name against ModuleHandle on every call, with no caching. A
        ' missing export gives a zero address, for which GetDelegateForFunctionPointer throws
        ' ArgumentNullException; the Try blocks of most BDC_ wrappers turn that into their default
        ' result.
        Dim funcAddr As Int32 = GetProcAddress(ModuleHandle, MethodName) 'get ptr to method
        ' DynamicInvoke returns the native result boxed as Object, which callers unbox with CInt,
        ' CBool or an assignment to IntPtr. For ByRef parameters it also writes the updated values
        ' back into args.
        API_Function = Marshal.GetDelegateForFunctionPointer(New IntPtr(funcAddr), DelegateFunctionType).DynamicInvoke(args)
    End Function

    ''' <summary>
    ''' Loads the library named under the "descripParamDLL" key of pmt_origen and keeps its handle
    ''' in ModuleHandle. Returns True only after BdcCodificacion has been called successfully. An
    ''' empty path leaves the result at its default False without loading anything, and any
    ''' exception also gives False.
    ''' </summary>
    Public Function OpenDLL(ByRef pmt_origen As clsPMTv8) As Boolean
        Try
            LibFilePath = pmt_origen.GetOtrosDatos("descripParamDLL", "")
            If LibFilePath <> "" Then
                ' LoadLibrary reports failure with a handle of 0 rather than an exception. The
                ' BdcCodificacion call right after is the first use of the handle, so a problem
                ' surfaces there and lands in the Catch.
                ModuleHandle = LoadLibrary(LibFilePath) '.dll se mapea a memoria virtual
                codificacion_dll = CStr(BDC_Codificacion())
                OpenDLL = True
            End If
        Catch ex As Exception
            OpenDLL = False
        End Try
    End Function

    ''' <summary>
    ''' Releases the library loaded by OpenDLL. ModuleHandle keeps its value afterwards, so every
    ''' BDC_ call must come before this point or after a new OpenDLL.
    ''' </summary>
    Public Sub CloseDLL()
        Try
            ' Any exception from the release is written to the log rather than passed to the
            ' caller.
            FreeLibrary(ModuleHandle) 'libera la .dll de la memoria
        Catch ex As Exception
            AddLog("modDLLs.CloseDLL: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "DLL MultiParam"

    ''' <summary>
    ''' Asks the loaded library for its encoding value. Unlike the other BDC_ functions it has no
    ''' Try, so a failure propagates; OpenDLL and BuscarMultiParametros both call it inside their
    ''' own Try blocks.
    ''' </summary>
    Public Function BDC_Codificacion() As Integer
        BDC_Codificacion = CInt(API_Function("BdcCodificacion", GetType(SelfBdcCodificacion), Nothing))
    End Function

    ''' <summary>
    ''' Reads the code with BdcLee to get a handle, then asks BdcParNumero for that handle's
    ''' parameter count. Any exception yields 0, which BDC_BuscarOpcionesBEDEC and
    ''' Generar_Base_Completa treat as a code without parameters.
    ''' </summary>
    Public Function BDC_NumeroParametros(ByVal codigo As String) As Integer
        Try
            Dim args() As Object = Nothing
            ' StringToHGlobalAnsi copies the code into unmanaged memory as null-terminated ANSI
            ' text, the form the native exports take.
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            ' The value BdcLee returns is the handle passed as h to the follow-up exports, so
            ' BdcLee must be called first.
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            args = New Object() {ptrOrden}
            BDC_NumeroParametros = CInt(API_Function("BdcParNumero", GetType(SelfBdcParNumero), args))
        Catch ex As Exception
            BDC_NumeroParametros = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the label of parameter par of the code. Strings come back from the library as
    ''' pointers, which PtrToStringAnsi copies into managed text. A zero pointer gives Nothing
    ''' rather than "", while an exception gives "".
    ''' </summary>
    Public Function BDC_RotuloParametro(ByVal codigo As String, ByVal par As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            args = New Object() {ptrOrden, par}
            Dim ptrParRotulo As IntPtr = API_Function("BdcParRotulo", GetType(SelfBdcParRotulo), args)
            BDC_RotuloParametro = Marshal.PtrToStringAnsi(ptrParRotulo)
        Catch ex As Exception
            BDC_RotuloParametro = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns how many options parameter par of the code has, or 0 on any exception.
    ''' GenerarCombinaciones and BDC_BuscarOpcionesBEDEC call it with par from 0 to the parameter
    ''' count minus 1, and use the result as the wrap-around limit for that position.
    ''' </summary>
    Public Function BDC_NumeroOpciones(ByVal codigo As String, ByVal par As Integer) As Integer
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            args = New Object() {ptrOrden, par}
            BDC_NumeroOpciones = CInt(API_Function("BdcOpcNumero", GetType(SelfBdcOpcNumero), args))
        Catch ex As Exception
            BDC_NumeroOpciones = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the label of option opc of parameter par, or "" if any call throws.
    ''' </summary>
    Public Function BDC_RotuloOpcion(ByVal codigo As String, ByVal par As Integer, ByVal opc As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            args = New Object() {ptrOrden, par, opc}
            Dim ptrOpcRotulo As IntPtr = API_Function("BdcOpcRotulo", GetType(SelfBdcOpcRotulo), args)
            BDC_RotuloOpcion = Marshal.PtrToStringAnsi(ptrOpcRotulo)
        Catch ex As Exception
            BDC_RotuloOpcion = ""
        End Try
    End Function

    ''' <summary>
    ''' Checks a complete code by decoding it directly with BdcDecodifica, without BdcLee. Any
    ''' positive handle counts as valid; a zero handle or an exception gives False.
    ''' </summary>
    Public Function BDC_EsValidaOpcion(ByVal codigo As String) As Boolean
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24) '> par = MaxParamIndex (6) * BDL_OPC_SIZ (4)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            ' CInt on the IntPtr takes the handle's numeric value, so the test is whether the
            ' decode returned a positive pointer.
            BDC_EsValidaOpcion = (CInt(ptrOrden) > 0)
        Catch ex As Exception
            BDC_EsValidaOpcion = False
        End Try
    End Function

    ''' <summary>
    ''' Byte size of the unmanaged option list: 4 bytes per Integer option, but never less than 24.
    ''' For example, Nothing or 3 options give 24, and 10 options give 40.
    ''' </summary>
    Private Function TamanoOpciones(ByVal lista_opciones() As Integer) As Integer
        If lista_opciones Is Nothing Then Return 24
        Return Math.Max(24, lista_opciones.Length * 4)
    End Function

    ''' <summary>
    ''' Checks an option combination against a root code. The code is read with BdcLee, the options
    ''' are copied into unmanaged memory as 32-bit integers, and BdcValida is called through
    ''' SelfBdcCalcula, which has the same shape. A native result of 0 means valid. A Nothing list
    ''' makes the Count call throw, which ends in False.
    ''' </summary>
    Public Function BDC_EsValidaOpcionBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As Boolean
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones)) ' > par = MaxParamIndex ( 6 ) * BDL_OPC_SIZ ( 4 )
            args = New Object() {ptrOrden, ptrOpcL}
            ' Only the list's own entries are written, so with an empty list the 24-byte buffer is
            ' passed without being filled.
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)
            BDC_EsValidaOpcionBEDEC = (API_Function("BdcValida", GetType(SelfBdcCalcula), args) = 0)
        Catch ex As Exception
            BDC_EsValidaOpcionBEDEC = False
        End Try
    End Function
    ''' <summary>
    ''' Reads the code and calls BdcValidos with a 128-byte buffer. Returns the integer that
    ''' BdcValidos yields, or 0 if any call throws.
    ''' </summary>
    Public Function BDC_Validos(ByVal codigo As String, ByRef salida As String) As Integer
        Try
            Dim ptrOrden As IntPtr
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrPar As IntPtr = Marshal.AllocHGlobal(128)
            args = New Object() {ptrCodigo}
            ptrOrden = CType(API_Function("BdcLee", GetType(SelfBdcLee), args), IntPtr)
            Dim num As Integer
            args = New Object() {ptrOrden, ptrPar}
            ' SelfBdcValidos passes opcl ByRef, so the export receives the address of ptrPar, and
            ' DynamicInvoke copies any changed pointer back into args(1).
            num = CInt(API_Function("BdcValidos", GetType(SelfBdcValidos), args))
            BDC_Validos = num
        Catch ex As Exception
            BDC_Validos = 0
        End Try

    End Function

    ''' <summary>
    ''' Reads the code, then runs BdcCalcula on its handle with a fresh 24-byte option buffer that
    ''' is not filled in. CBool turns every non-zero native result into True, so a result of -1 also
    ''' gives True here.
    ''' </summary>
    Public Function BDC_Calcula(ByVal codigo As String) As Boolean
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim opcl As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, opcl}
            ' The array is built with the string pointer, and its first slot is then replaced by
            ' the handle, so BdcCalcula receives the BdcLee handle as h.
            args(0) = ptrOrden
            BDC_Calcula = CBool(API_Function("BdcCalcula", GetType(SelfBdcCalcula), args))
        Catch ex As Exception
            BDC_Calcula = False
        End Try
    End Function

#End Region

#Region "DLL BEDEC"

    ''' <summary>
    ''' Turns a root code plus one option index per parameter into a concrete code. BdcLee reads the
    ''' root, the indices are copied into unmanaged memory, BdcCalcula applies them, and BdcCodigo
    ''' returns the resulting code. A BdcCalcula result of -1 gives "", which GenerarCombinaciones
    ''' skips; BDC_BuscarOpcionesBEDEC and Generar_Base_Completa use this same function to build the
    ''' codes they compare or create.
    ''' </summary>
    Public Function BDC_CodigoBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)
            ' BdcCalcula must run before BdcCodigo, because it is the call that receives the
            ' options for this handle.
            Dim res As Integer = CInt(API_Function("BdcCalcula", GetType(SelfBdcCalcula), args))
            ' Both unmanaged buffers are released before the early return.
            If res = -1 Then
                Marshal.FreeHGlobal(ptrOpcL)
                Marshal.FreeHGlobal(ptrCodigo)
                Return ""
            End If
            Dim ptrCod As IntPtr
            args = New Object() {ptrOrden}
            ptrCod = API_Function("BdcCodigo", GetType(SelfBdcCodigo), args)
            ' The option buffer is freed once BdcCodigo has returned. The variable is then reused
            ' only to hold the returned code pointer, which is read but not freed here.
            Marshal.FreeHGlobal(ptrOpcL)
            ptrOpcL = ptrCod
            BDC_CodigoBEDEC = Marshal.PtrToStringAnsi(ptrOpcL)
            Marshal.FreeHGlobal(ptrCodigo)

        Catch ex As Exception
            BDC_CodigoBEDEC = ""
        End Try
    End Function
    ''' <summary>
    ''' Asks BdcFamilia for the family of a code, passing the ANSI string directly with no BdcLee
    ''' handle. SelfBdcLee is used because it has the same pointer-in, pointer-out shape.
    ''' Generar_Base_Completa uses the result to look up the family concept.
    ''' </summary>
    Public Function BDC_Familia(ByVal codigo As String) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrFam As IntPtr
            ptrFam = API_Function("BdcFamilia", GetType(SelfBdcLee), args)
            BDC_Familia = Marshal.PtrToStringAnsi(ptrFam)
        Catch ex As Exception
            BDC_Familia = ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the code and calls BdcError with a 24-byte buffer passed by reference. Returns the
    ''' text at args(1) rather than the integer status, and "" on any exception.
    ''' </summary>
    Public Function BDC_Error(ByVal codigo As String) As String
        Try
            Dim args() As Object = Nothing
            Dim err As Integer
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)
            Dim ptrErr As IntPtr = Marshal.AllocHGlobal(24)

            args = New Object() {ptrOrden, ptrErr}
            err = CInt(API_Function("BdcError", GetType(SelfBdcError), args))
            ' Reading args(1) instead of ptrErr picks up the pointer as DynamicInvoke wrote it
            ' back after the ByRef call, so if the export replaced the pointer, the new one is
            ' converted.
            BDC_Error = Marshal.PtrToStringAnsi(CType(args(1), IntPtr))
        Catch ex As Exception
            BDC_Error = ""
        End Try
    End Function

    ''' <summary>
    ''' Same as BDC_Error, except that BdcCalcula first applies the option list to the handle, so
    ''' the error text refers to that combination. BdcCalcula's own result is discarded, so the
    ''' error is read even when BdcCalcula returns -1.
    ''' </summary>
    Public Function BDC_ErrorBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim err As String
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden, ptrOpcL}
            ' CStr only converts the integer status; the message itself is taken from args(1) on
            ' the next line.
            err = CStr(API_Function("BdcError", GetType(SelfBdcError), args))
            BDC_ErrorBEDEC = Marshal.PtrToStringAnsi(CType(args(1), IntPtr))
        Catch ex As Exception
            BDC_ErrorBEDEC = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns what BdcDesNumero reports for a complete code that BdcDecodifica turned into a
    ''' handle, using a 24-byte scratch buffer; 0 on any exception. The functions without the BEDEC
    ''' suffix all start from a complete code through BdcDecodifica. Their BEDEC counterparts start
    ''' from a root code read by BdcLee and apply an explicit option list through BdcCalcula before
    ''' asking the same question.
    ''' </summary>
    Public Function BDC_DesNumero(ByVal codigo As String) As Integer
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim opcl As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, opcl}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            args = New Object() {ptrOrden}
            BDC_DesNumero = CInt(API_Function("BdcDesNumero", GetType(SelfBdcDesNumero), args))
        Catch ex As Exception
            BDC_DesNumero = 0
        End Try
    End Function

    ''' <summary>
    ''' Same value as BDC_DesNumero, but for the combination that lista_opciones gives when applied
    ''' to the root code through BdcCalcula, whose result is not checked.
    ''' </summary>
    Public Function BDC_DesNumeroBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As Integer
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden}
            BDC_DesNumeroBEDEC = CInt(API_Function("BdcDesNumero", GetType(SelfBdcDesNumero), args))
        Catch ex As Exception
            BDC_DesNumeroBEDEC = 0
        End Try
    End Function

    ''' <summary>
    ''' Gets the price of a complete code. The 24-byte buffer first serves BdcDecodifica and is then
    ''' passed to BdcPrecio. Its first 8 bytes are read back and interpreted as a Double.
    ''' </summary>
    Public Function BDC_Precio(ByVal codigo As String) As Decimal
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            Dim i As Integer

            args = New Object() {ptrOrden, ptrOpcL}
            API_Function("BdcPrecio", GetType(SelfBdcPrecio), args)
            Dim arrBytesA(7) As Byte
            For i = 0 To 7
                arrBytesA(i) = Marshal.ReadByte(ptrOpcL, i)

            Next
            ' New Decimal throws OverflowException for NaN, infinity or a value beyond Decimal's
            ' range, in which case the Catch returns 0.
            BDC_Precio = New Decimal(BitConverter.ToDouble(arrBytesA, 0))
        Catch ex As Exception
            BDC_Precio = 0
        End Try
    End Function

    ''' <summary>
    ''' BEDEC form of BDC_Precio. The option list is applied with BdcCalcula, and its buffer, at
    ''' least 24 bytes, is then reused as the output of BdcPrecio, so the first 8 bytes read as a
    ''' Double replace the first two options.
    ''' </summary>
    Public Function BDC_PrecioBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As Decimal
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim i As Integer

            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden, ptrOpcL}
            API_Function("BdcPrecio", GetType(SelfBdcPrecio), args)
            Dim arrBytes(7) As Byte
            For i = 0 To 7
                arrBytes(i) = Marshal.ReadByte(ptrOpcL, i)
            Next
            BDC_PrecioBEDEC = New Decimal(BitConverter.ToDouble(arrBytes, 0))
        Catch ex As Exception
            BDC_PrecioBEDEC = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the BdcUnidad text of a complete code, or "" on any exception.
    ''' </summary>
    Public Function BDC_Unidades(ByVal codigo As String) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)
            Dim ptrUni As IntPtr

            args = New Object() {ptrOrden}
            ptrUni = API_Function("BdcUnidad", GetType(SelfBdcUnidad), args)
            BDC_Unidades = Marshal.PtrToStringAnsi(ptrUni)
        Catch ex As Exception
            BDC_Unidades = ""
        End Try
    End Function

    ''' <summary>
    ''' BdcUnidad text for the combination given by lista_opciones. Generar_Base_Completa stores it
    ''' in the concept's "ud" field.
    ''' </summary>
    Public Function BDC_UnidadesBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim ptrUni As IntPtr

            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden}
            ptrUni = API_Function("BdcUnidad", GetType(SelfBdcUnidad), args)
            BDC_UnidadesBEDEC = Marshal.PtrToStringAnsi(ptrUni)
        Catch ex As Exception
            BDC_UnidadesBEDEC = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the BdcResumen text of a complete code, or "" on any exception.
    ''' </summary>
    Public Function BDC_Resumen(ByVal codigo As String) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            Dim ptrBre As IntPtr
            args = New Object() {ptrOrden}
            ptrBre = API_Function("BdcResumen", GetType(SelfBdcResumen), args)
            BDC_Resumen = Marshal.PtrToStringAnsi(ptrBre)
        Catch ex As Exception
            BDC_Resumen = ""
        End Try
    End Function

    ''' <summary>
    ''' BdcResumen text for an option combination. Generar_Base_Completa stores it as "textocorto".
    ''' </summary>
    Public Function BDC_ResumenBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim ptrBre As IntPtr
            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden}
            ptrBre = API_Function("BdcResumen", GetType(SelfBdcResumen), args)
            BDC_ResumenBEDEC = Marshal.PtrToStringAnsi(ptrBre)
        Catch ex As Exception
            BDC_ResumenBEDEC = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the BdcTexto text of a complete code, or "" on any exception.
    ''' </summary>
    Public Function BDC_Texto(ByVal codigo As String) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            Dim ptrTex As IntPtr
            args = New Object() {ptrOrden}
            ptrTex = API_Function("BdcTexto", GetType(SelfBdcTexto), args)
            BDC_Texto = Marshal.PtrToStringAnsi(ptrTex)
        Catch ex As Exception
            BDC_Texto = ""
        End Try
    End Function

    ''' <summary>
    ''' BdcTexto text for an option combination. Generar_Base_Completa stores it as "textolargo".
    ''' </summary>
    Public Function BDC_TextoBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim ptrTex As IntPtr
            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden}
            ptrTex = API_Function("BdcTexto", GetType(SelfBdcTexto), args)
            BDC_TextoBEDEC = Marshal.PtrToStringAnsi(ptrTex)
        Catch ex As Exception
            BDC_TextoBEDEC = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the code that BdcDesCodigo gives for position des of a complete code, or "" on any
    ''' exception.
    ''' </summary>
    Public Function BDC_DesCodigo(ByVal codigo As String, ByVal des As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            Dim res As IntPtr
            args = New Object() {ptrOrden, des}
            res = API_Function("BdcDesCodigo", GetType(SelfBdcDesCodigo), args)
            BDC_DesCodigo = Marshal.PtrToStringAnsi(res)
        Catch ex As Exception
            BDC_DesCodigo = ""
        End Try
    End Function

    ''' <summary>
    ''' Same as BDC_DesCodigo, but for the option combination applied through BdcCalcula.
    ''' </summary>
    Public Function BDC_DesCodigoBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer, ByVal des As Integer) As String
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim res As IntPtr
            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            ReDim args(0)
            args = New Object() {ptrOrden, des}
            res = API_Function("BdcDesCodigo", GetType(SelfBdcDesCodigo), args)
            BDC_DesCodigoBEDEC = Marshal.PtrToStringAnsi(res)
        Catch ex As Exception
            BDC_DesCodigoBEDEC = ""
        End Try
    End Function

    ''' <summary>
    ''' Finds the option combination of codigo_raiz that produces codigo and writes it into
    ''' lista_opciones_hijo. It steps through the combinations like an odometer and compares each
    ''' result of BDC_CodigoBEDEC with codigo. Exceptions are swallowed, leaving the list in
    ''' whatever state it had reached.
    ''' </summary>
    Public Sub BDC_BuscarOpcionesBEDEC(ByVal codigo_raiz As String, ByVal codigo As String, ByRef lista_opciones_hijo() As Integer)
        Try
            Dim acabado As Boolean = False
            Dim generado As Boolean = False
            Dim contIndice As Integer
            Dim num_pars_raiz As Integer = BDC_NumeroParametros(codigo_raiz)

            ' A root without parameters, or one whose count failed, gets the one-element list {0},
            ' and no search is done.
            If num_pars_raiz = 0 Then
                ReDim lista_opciones_hijo(0)
                lista_opciones_hijo(0) = 0
                Exit Sub
            End If
            ReDim lista_opciones_hijo(num_pars_raiz - 1)

            Dim indicadores_opciones_hijo() As Integer ' Opciones permitidas.... Debugger.
            ReDim indicadores_opciones_hijo(num_pars_raiz - 1)
            ' After this loop contIndice equals num_pars_raiz, a value the position index i below
            ' never takes, so the test on it lets every position be stepped.
            For contIndice = 0 To num_pars_raiz - 1
                indicadores_opciones_hijo(contIndice) = BDC_NumeroOpciones(codigo_raiz, contIndice)
                lista_opciones_hijo(contIndice) = 0
            Next

            Dim i As Integer
            ' Each pass of the inner loops advances the list by one step. The last position is
            ' incremented, and when it reaches its option count it returns to 0 and the carry
            ' moves left. acabado marks a step that stopped without carrying past position 0;
            ' generado marks a full wrap back to all zeros. With option counts {2,3}, the
            ' combinations tried are {0,1}, {0,2}, {1,0}, {1,1}, {1,2}, and {0,0} last, after the
            ' wrap.
            While Not acabado And Not generado
                While Not acabado And Not generado
                    i = num_pars_raiz - 1
                    While i >= 0 And Not acabado
                        If contIndice <> i Then
                            lista_opciones_hijo(i) = lista_opciones_hijo(i) + 1
                            If lista_opciones_hijo(i) = indicadores_opciones_hijo(i) Then
                                lista_opciones_hijo(i) = 0
                            Else
                                acabado = True '!Bandera de acabado
                            End If
                        End If
                        If Not acabado Then 'Si no he acabado sigo recorriendo
                            i = i - 1
                        End If
                    End While
                    ' i stays at the position that absorbed the increment, so generado becomes
                    ' True only when every position carried and i dropped to -1.
                    generado = (i = -1)
                End While
                Dim codigo_BEDEC As String
                codigo_BEDEC = BDC_CodigoBEDEC(codigo_raiz, lista_opciones_hijo)
                ' acabado is reused here as the match flag. On a match the outer loop stops with
                ' the matching list; otherwise it steps again. A full wrap also ends the loop, so
                ' when nothing matches the list is left at all zeros.
                acabado = (codigo_BEDEC = codigo)
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the BdcFactor value for position des of a complete code. The 24-byte buffer serves
    ''' first for BdcDecodifica and then as the output, whose first 8 bytes are read as a Double.
    ''' Returns 0 on any exception, including a value that Decimal cannot hold.
    ''' </summary>
    Public Function BDC_DesFactor(ByVal codigo As String, ByVal des As Integer) As Decimal
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            Dim i As Integer

            args = New Object() {ptrOrden, des, ptrOpcL}
            API_Function("BdcFactor", GetType(SelfBdcFactor), args)
            Dim arrBytes(7) As Byte
            For i = 0 To 7
                arrBytes(i) = Marshal.ReadByte(ptrOpcL, i)
            Next
            BDC_DesFactor = New Decimal(BitConverter.ToDouble(arrBytes, 0))
        Catch ex As Exception
            BDC_DesFactor = 0
        End Try
    End Function

    ''' <summary>
    ''' BEDEC form of BDC_DesFactor. The option list is applied with BdcCalcula first, and the same
    ''' buffer then receives the BdcFactor value for position des.
    ''' </summary>
    Public Function BDC_DesFactorBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer, ByVal des As Integer) As Decimal
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim i As Integer

            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden, des, ptrOpcL}
            API_Function("BdcFactor", GetType(SelfBdcFactor), args)
            Dim arrBytes(7) As Byte
            For i = 0 To 7
                arrBytes(i) = Marshal.ReadByte(ptrOpcL, i)
            Next
            BDC_DesFactorBEDEC = New Decimal(BitConverter.ToDouble(arrBytes, 0))
        Catch ex As Exception
            BDC_DesFactorBEDEC = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the BdcRendimiento value for position des of a complete code. The Boolean result of
    ''' the export is ignored; the value is read as a Double from the first 8 bytes of the buffer,
    ''' with 0 on any exception.
    ''' </summary>
    Public Function BDC_DesRendimiento(ByVal codigo As String, ByVal des As Integer) As Decimal
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(24)
            args = New Object() {ptrCodigo, ptrOpcL}
            Dim ptrOrden As IntPtr = API_Function("BdcDecodifica", GetType(SelfBdcDecodifica), args)

            Dim i As Integer

            args = New Object() {ptrOrden, des, ptrOpcL}
            API_Function("BdcRendimiento", GetType(SelfBdcRendimiento), args)
            Dim arrBytes(7) As Byte
            For i = 0 To 7
                arrBytes(i) = Marshal.ReadByte(ptrOpcL, i)
            Next
            BDC_DesRendimiento = New Decimal(BitConverter.ToDouble(arrBytes, 0))
        Catch ex As Exception
            BDC_DesRendimiento = 0
        End Try
    End Function

    ''' <summary>
    ''' BEDEC form of BDC_DesRendimiento. The option list is applied with BdcCalcula, and the buffer
    ''' that held it then receives the 8-byte result for position des.
    ''' </summary>
    Public Function BDC_DesRendimientoBEDEC(ByVal codigo As String, ByVal lista_opciones() As Integer, ByVal des As Integer) As Decimal
        Try
            Dim args() As Object = Nothing
            Dim ptrCodigo As IntPtr = Marshal.StringToHGlobalAnsi(codigo)
            args = New Object() {ptrCodigo}
            Dim ptrOrden As IntPtr = API_Function("BdcLee", GetType(SelfBdcLee), args)

            Dim ptrOpcL As IntPtr = Marshal.AllocHGlobal(TamanoOpciones(lista_opciones))
            args = New Object() {ptrOrden, ptrOpcL}
            Marshal.Copy(lista_opciones, 0, ptrOpcL, lista_opciones.Count)

            Dim i As Integer

            API_Function("BdcCalcula", GetType(SelfBdcCalcula), args)
            args = New Object() {ptrOrden, des, ptrOpcL}
            API_Function("BdcRendimiento", GetType(SelfBdcRendimiento), args)
            Dim arrBytes(7) As Byte
            For i = 0 To 7
                arrBytes(i) = Marshal.ReadByte(ptrOpcL, i)
            Next
            BDC_DesRendimientoBEDEC = New Decimal(BitConverter.ToDouble(arrBytes, 0))
        Catch ex As Exception
            BDC_DesRendimientoBEDEC = 0
        End Try
    End Function

#End Region

#Region "Generar Bases"

    ''' <summary>
    ''' Fills the project base from the library. It visits every concept with a positive idx whose
    ''' code starts with B, in code order. Parametric roots, marked by units "*", get their
    ''' instances generated; instances with a zero price get their units, texts and price filled in
    ''' from the library. The library is loaded at the start and released at the end. With no Try
    ''' block, an exception stops the run before CloseDLL and the progress-bar reset.
    ''' </summary>
    Public Sub Generar_Base_Completa()
        NuevoCambio("")

        OpenDLL(pmt)

        Dim num_pars As Integer
        Dim cmb As OleDb.OleDbCommand
        Dim grid As DataView
        Dim codigo_raiz As String
        Dim cfamilia As clsConcepto
        Dim sql As String
        Dim adap As OleDb.OleDbDataAdapter
        Dim dataset As DataSet
        Dim idx As Long
        Dim concepto As clsConcepto
        Dim i As Integer
        Dim lista_opciones_hijo() As Integer
        Dim unidades As String
        Dim codigo_familia As String
        Dim resumen As String
        Dim texto As String
        Dim precio As Decimal


        ' Only ids are fetched; each concept is then loaded through pmt.Concepto, so the DataView
        ' serves just as the ordered list of rows to visit.
        sql = "SELECT idx FROM Conceptos WHERE (idx > 0) AND (codigo LIKE 'B%') ORDER BY [codigo]"
        cmb = New OleDb.OleDbCommand(sql, pmt.cnn)
        adap = New OleDb.OleDbDataAdapter(cmb)
        dataset = New DataSet
        adap.Fill(dataset, "Conceptos")
        grid = New DataView(dataset.Tables("Conceptos"))
        frmMain.IniciarBarraProgreso(grid.Count)

        For i = 0 To grid.Count - 1
            frmMain.AsignarPorcentajeProgreso(i)
            ' DoEvents keeps the form responsive and lets the progress bar and info text repaint
            ' during the long loop.
            My.Application.DoEvents()
            idx = CLng(grid.Item(i).Item("idx"))
            concepto = pmt.Concepto(idx)
            codigo_raiz = concepto.GetDataCodigo
            My.Application.DoEvents()
            unidades = concepto.GetDataUnidades
            ' With parameters, every combination of the root is generated. Without parameters, the
            ' single code built from an empty option list is created, unless it already exists.
            If Not concepto.esCapitulo And unidades = "*" Then
                num_pars = BDC_NumeroParametros(codigo_raiz)
                frmMain.txtInfo.Text = "Generando base completa: " & codigo_raiz & " (" & num_pars & ")"
                If num_pars > 0 Then
                    GenerarCombinaciones(codigo_raiz)
                Else
                    'codigo BEDEC sin parametros
                    lista_opciones_hijo = Nothing
                    ' ReDim to -1 makes an empty array, so BDC_CodigoBEDEC copies no options and
                    ' TamanoOpciones still sizes the buffer at 24 bytes. Nothing would make the
                    ' Count call inside it throw.
                    ReDim lista_opciones_hijo(-1)
                    Dim codigo_BEDEC As String
                    codigo_BEDEC = BDC_CodigoBEDEC(codigo_raiz, lista_opciones_hijo)
                    If Not pmt.ExisteConcepto(codigo_BEDEC) Then
                        pmt.GenerarInstanciaBEDEC_ParametricoDLL(codigo_raiz, codigo_BEDEC, lista_opciones_hijo)
                    End If
                End If
            ElseIf Not concepto.esCapitulo And concepto.GetDataPrecio = 0 Then
                codigo_familia = BDC_Familia(codigo_raiz)
                cfamilia = pmt.Concepto(codigo_familia)
                Dim norma As String
                norma = cfamilia.GetDataString("norma")
                If norma <> "MP" Then
                    'obteniendo las opciones del Codigo_raiz BEDEC para luegi hacer las validaciones
                    lista_opciones_hijo = Nothing
                    ' If no combination matches, the search leaves all zeros, so the data written
                    ' below comes from the all-zero combination.
                    BDC_BuscarOpcionesBEDEC(codigo_familia, codigo_raiz, lista_opciones_hijo)
                    unidades = BDC_UnidadesBEDEC(codigo_familia, lista_opciones_hijo)
                    resumen = BDC_ResumenBEDEC(codigo_familia, lista_opciones_hijo)
                    texto = BDC_TextoBEDEC(codigo_familia, lista_opciones_hijo)
                    precio = BDC_PrecioBEDEC(codigo_familia, lista_opciones_hijo)

                    concepto.SetDataString("ud", unidades)
                    concepto.SetDataString("textocorto", resumen)
                    concepto.SetDataString("textolargo", texto)
                    concepto.SetDataDecimal("precio", precio)

                End If

            End If
            ' These three calls run after every row, whichever branch was taken, before the next
            ' concept is loaded.
            pmt.UpdateDataSet("Conceptos")
            pmt.ClearDataSet("Conceptos")
            modFileManager.ClearMemory()
            My.Application.DoEvents()
        Next
        frmMain.txtInfo.Text = "Generando base completa: Finalizado"
        My.Application.DoEvents()
        ' The library is released only after all rows, because every BDC_ call in the loop and in
        ' GenerarCombinaciones needs it loaded.
        CloseDLL()
        frmMain.AsignarPorcentajeProgreso(grid.Count)
        frmMain.DesactivarBarraProgreso()
        frmMain.Cursor = Windows.Forms.Cursors.Default
        System.Windows.Forms.MessageBox.Show("Finalizado")
    End Sub

    ''' <summary>
    ''' Generates one instance for every option combination of a parametric root. The parameter and
    ''' option counts come from the library. Combinations are walked like an odometer starting from
    ''' all zeros, and each is turned into a code by BDC_CodigoBEDEC. A concept is created only for
    ''' non-empty codes not already present, so running it again adds just what is missing.
    ''' Exceptions are logged.
    ''' </summary>
    Public Sub GenerarCombinaciones(ByVal codigo_raiz As String)
        Try
            Dim acabado As Boolean = False
            Dim num_pars_raiz As Integer

            Dim num_combinaciones As Integer
            Dim lista_opciones_hijo() As Integer ' Mixto de indicadores y contadores.
            Dim indicadores_opciones_hijo() As Integer ' Opciones permitidas.... Debugger.
            Dim codigo_BEDEC As String
            Dim i As Integer ' Indice....
            Dim j As Integer ' Indice....
            Dim generado As Boolean = False
            Dim salida As String = ""
            Dim cod_err As Integer
            num_pars_raiz = BDC_NumeroParametros(codigo_raiz)
            num_combinaciones = 1
            ReDim lista_opciones_hijo(num_pars_raiz - 1)
            ReDim indicadores_opciones_hijo(num_pars_raiz - 1)
            For i = 0 To num_pars_raiz - 1
                indicadores_opciones_hijo(i) = BDC_NumeroOpciones(codigo_raiz, i)
                ' The product of all option counts is the number of combinations; counts {4,5,10},
                ' for example, give 200. A product beyond the Integer range raises
                ' OverflowException, which the Catch logs.
                num_combinaciones = num_combinaciones * indicadores_opciones_hijo(i)
                lista_opciones_hijo(i) = 0
            Next
            ' Roots with more than 50000 combinations are not expanded. BdcValidos is still
            ' called, and the root's "norma" is set to "MP", which Generar_Base_Completa checks on
            ' family concepts before filling in instance data.
            If num_combinaciones > 50000 Then
                'OJO contadores a un art.
                cod_err = BDC_Validos(codigo_raiz, salida)
                pmt.Concepto(codigo_raiz).SetDataString("norma", "MP")
                Exit Sub
            End If
            ' Unlike BDC_BuscarOpcionesBEDEC, the current combination is used before stepping, so
            ' the all-zero combination comes first. With counts {2,3} the codes come from {0,0},
            ' {0,1}, {0,2}, {1,0}, {1,1} and {1,2}; then every position wraps and the loop ends.
            While Not acabado

                codigo_BEDEC = BDC_CodigoBEDEC(codigo_raiz, lista_opciones_hijo)
                If codigo_BEDEC <> "" Then
                    If Not pmt.ExisteConcepto(codigo_BEDEC) Then
                        frmMain.txtInfo.Text = "Generando base completa: " & codigo_raiz & " (" & codigo_BEDEC & ")"
                        My.Application.DoEvents()
                        pmt.GenerarInstanciaBEDEC_ParametricoDLL(codigo_raiz, codigo_BEDEC, lista_opciones_hijo)
                    End If
                End If

                generado = False
                While Not generado And Not acabado
                    j = num_pars_raiz - 1
                    While j >= 0 And Not generado
                        ' i still holds num_pars_raiz from the For loop, so this test never
                        ' excludes a position.
                        If i <> j Then
                            lista_opciones_hijo(j) = lista_opciones_hijo(j) + 1
                            If lista_opciones_hijo(j) = indicadores_opciones_hijo(j) Then
                                lista_opciones_hijo(j) = 0
                            Else
                                generado = True
                            End If
                        End If
                        If Not generado Then
                            j -= 1
                        End If
                    End While
                    ' j reaches -1 only when every position carried, meaning all combinations have
                    ' been visited. With no parameters the inner loop is skipped, j is -1 at once,
                    ' and only the empty combination is generated.
                    acabado = (j = -1)
                End While
            End While
        Catch ex As Exception
            AddLog("modDLLs.GenerarCombinaciones: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Buscar Multiparam"
    ''' <summary>
    ''' Writes a report to a text file named after today's date in yyyyMMdd form, one line per
    ''' selected concept giving its code and parameter count. If the file exists, the user is asked
    ''' first; answering No leaves the file untouched and loads nothing. Errors are logged.
    ''' </summary>
    Public Sub BuscarMultiParametros()
        Try

            Dim fecha As String
            fecha = Now.ToString("yyyyMMdd")
            Dim path As String
            path = "C:\DALRODEX.Desarrollo\" & fecha & ".txt"
            Dim num_pars As String
            Dim num_parsMax As Integer
            Dim cmb As OleDb.OleDbCommand
            Dim grid As DataView
            Dim codigo_raiz As String
            Dim sql As String
            Dim adap As OleDb.OleDbDataAdapter
            Dim dataset As DataSet
            Dim idx As Long
            Dim concepto As clsConcepto

            Dim i As Integer
            If modFileManager.ExisteArchivo(path) Then
                If MessageBox.Show("El archivo " & path & " ya existe. ¿Desea reemplazarlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            Dim fs As System.IO.FileStream
            ' FileMode.Create creates the file or truncates it, so the stream opened again below
            ' with FileMode.Open writes into an empty file.
            fs = New System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            fs.Close()

            fs = New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Write)
            Dim sw As System.IO.StreamWriter
            ' Encoding.UTF8 makes the writer emit a byte-order mark at the start of the file.
            sw = New System.IO.StreamWriter(fs, System.Text.Encoding.UTF8)

            ' The library must be loaded before BDC_Codificacion and BDC_NumeroParametros below
            ' can resolve their exports.
            OpenDLL(pmt)

            num_parsMax = BDC_Codificacion()
            sql = "SELECT idx FROM Conceptos WHERE ([codigo]='132')"
            cmb = New OleDb.OleDbCommand(sql, pmt.cnn)
            adap = New OleDb.OleDbDataAdapter(cmb)
            dataset = New DataSet
            adap.Fill(dataset, "Conceptos")
            grid = New DataView(dataset.Tables("Conceptos"))
            frmMain.IniciarBarraProgreso(grid.Count())
            For i = 0 To grid.Count - 1
                frmMain.AsignarPorcentajeProgreso(i)
                idx = CLng(grid.Item(i).Item("idx"))
                concepto = pmt.Concepto(idx)
                codigo_raiz = concepto.GetDataCodigo
                num_pars = CStr(BDC_NumeroParametros(codigo_raiz))
                ' Chr(9) is a tab, so each line holds the code and its count as two tab-separated
                ' fields.
                sw.WriteLine(codigo_raiz & Chr(9) & num_pars)
                My.Application.DoEvents()

            Next
            frmMain.AsignarPorcentajeProgreso(grid.Count)

            ' The writer is closed before the stream under it, and the library is released only
            ' after the last BDC_ call.
            sw.Close()
            fs.Close()
            CloseDLL()

            frmMain.DesactivarBarraProgreso()
            frmMain.Cursor = Windows.Forms.Cursors.Default
        Catch ex As Exception
            AddLog("modDLLs.BuscarMultiParametros: " & ex.Message)
        End Try
    End Sub
#End Region


End Module
