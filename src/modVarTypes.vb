' Declares the program's shared constants and process-wide mutable state as public members of one
' module, so every form, class and module reads and writes the same single copy without passing it
' around. It has no methods. Each value holds its initializer from the moment the module is first
' used, and anything without an initializer starts as Nothing, False or zero. Because everything
' here is global, a flag set by one routine stays set for every other caller until some code
' resets it.
Imports ADODB
Imports System.IO
Module modVarTypes

    ''' <summary>
    ''' Operation codes passed around as plain integers. Each value is distinct and 5 is not
    ''' assigned, so a new code must use a value not already listed here.
    ''' </summary>
    Public Const dhAÑADIR = 0
    Public Const dhELIMINAR = 1
    Public Const dhMODIFICAR = 2
    Public Const dhTRUNCAR = 3
    Public Const dhRECUPERAR_ESTADO = 4
    Public Const dhINCREMENTAR_POSICIONES = 6
    Public Const dhDECREMENTAR_POSICIONES = 7
    Public Const dhACTUALIZAR = 8
    Public Const dhBACKUP_PMT = 9


    ''' <summary>
    ''' These are mutable Integer fields rather than constants, so other code can change them at run
    ''' time. All start at 2 except decDFS and decDRS, which start at 3.
    ''' </summary>
    Public decDC As Integer = 2
    Public decDFS As Integer = 3
    Public decDRS As Integer = 3
    Public decDUO As Integer = 2
    Public decDI As Integer = 2
    Public decDES As Integer = 2
    Public decDN As Integer = 2
    Public decDD As Integer = 2
    Public decDS As Integer = 2
    Public decDSP As Integer = 2
    Public decDEC As Integer = 2


    ''' <summary>
    ''' Each of the four margin strings holds 19 space-separated values written with a comma as the
    ''' decimal mark. Splitting on spaces therefore yields 19 entries, the same count as the 19
    ''' slots (0 to 18) of pagina_listado. Turning them into numbers depends on a culture whose
    ''' decimal separator is a comma.
    ''' </summary>
    Public Const MARGEN_SUP = "0,90 0,50 0,90 0,50 0,50 0,90 0,90 0,50 0,50 0,42 0,90 0,90 0,90 0,50 0,90 0,50 0,50 0,50 0,50"
    Public Const MARGEN_INF = "1,20 1,20 1,20 1,20 0,80 1,20 1,20 1,20 1,20 0,80 1,20 1,20 1,20 0,80 1,20 1,20 1,20 1,20 1,20"
    Public Const MARGEN_IZQ = "1,30 0,90 1,30 0,90 1,00 6,00 1,50 1,10 1,10 0,25 1,30 1,30 1,30 1,00 1,30 1,00 1,00 0,90 0,90"
    Public Const MARGEN_DER = "0,10 0,00 0,10 0,00 0,00 0,60 0,00 0,00 0,00 0,18 0,10 0,10 0,10 0,40 0,10 1,00 1,00 0,00 0,00"

    '---- control de uso ----
    Public pmt As clsPMTv8
    ''' <summary>
    ''' Shared references of the same class; each stays Nothing until some code assigns it.
    ''' </summary>
    Public db_pmt As clsPMTv8
    Public xp_pmt As clsPMTv8
    Public null_pmt As clsPMTv8
    Public auto_pmt As clsPMTv8
    Public catalog_pmt As clsPMTv8
    Public isTryUser As Boolean
    Public userId As String
    '-------------------------------------------
    Public primera_ejecucion_2014 As Boolean = False
    Public insertandoF8 As Boolean = False 'para cargar un concepto con posibles F8 dentro usando LoadPartidaBase()
    Public permitir_mezclar As Boolean
    Public actual_form As String
    ''' <summary>
    ''' Bound 18 gives indexes 0 to 18, so the array has 19 elements.
    ''' </summary>
    Public pagina_listado(18) As Integer
    Public costes_indirectos As Decimal = 0
    Public id_textolargo As Long
    Public ruta_grid1 As String
    Public ruta_grid2 As String
    Public ruta_pos1 As String
    Public ruta_pos2 As String
    Public num_cert As Integer
    Public scroll1 As Integer
    Public scroll2 As Integer
    Public scrollM As Integer
    Public scrollC As Integer
    'temporales------------------- #################### ----------------
    Public con_columnas_tipo As Boolean = True
    Public con_columnas_real As Boolean = True
    Public con_columnas_cert As Boolean = True
    Public con_columnas_ta As Boolean = True
    'temporales------------------- #################### ----------------
    Public windows_vista As Boolean = False
    Public windows8 As Boolean = False
    Public rellenar_vacios As Boolean
    Public cambio_capitulo As Boolean
    Public generando_automatico As Boolean
    Public cargando_base_precios As Boolean
    Public total_tipo As Decimal
    Public total_real As Decimal
    Public total_cert As Decimal
    Public version_desarrolladores As Boolean
    Public version_super_usuario As Boolean
    Public version_estudiantes As Boolean
    Public version_beta As Boolean


    ' ----valores máximos para los subitems de <VE>----
    Public Const MAX_LM_VE = 10
    Public Const MAX_LC_VE = 10
    Public Const MAX_PAR_VE = 9
    Public Const MAX_CAP_VE = 3

    ' ----valores máximos para el diseño de las tablas temporales de vistas----
    Public Const MAX_REGM_VE = 80
    Public Const MAX_REGC_VE = 80
    Public Const MAX_REGD_VE = 150

    ' --------versiones--------------------------------------
    Public VER_NORNEDOR As String
    Public VER_PREOC As String
    ''' <summary>
    ''' Marker in the title of the bundled price base (designer text of tsbBase).
    ''' </summary>
    Public VER_PELVORO As String = "PREOC"
    Public version_parcial As String
    Public version_completa As String
    ' -----------------------------------------------------
    Public id_session As Long
    Public Const FORMATO_BC3 As String = "FIEBDC-3/2012"
    Public Const PLANTILLA_XLS_PMT As String = "plantillaXLS_PMT 2017v10.0.xls"
    Public Const PLANTILLA_EXCEL As String = "plantillaExcel 2017v10.0.xls"
    Public Const GUIA_USUARIO As String = "Guía del Usuario NORNEDOR 2017v10.0.pdf"
    Public realizar_backup_base As Boolean = False
    Public predecir_codigo As Boolean = False
    Public pendiente_actualizacion As Boolean = False
    Public version_catalogo_servidor As String = ""

    Public ruta_excel As String
    ''' <summary>
    ''' Inside a VB string literal the doubled quote at the end stands for one double-quote
    ''' character. That quote is therefore a delimiter along with the space and the punctuation
    ''' before it.
    ''' </summary>
    Public Const DELIMITADORES As String = " .,\@/¿?()<>[]-*:¡!&+;"""
    '-----------------------------------------------------------
    Public grabar_deshacer As Boolean
    Public presupuesto_modificado As Boolean
    Public resolucion_inferior As Boolean

    ' -----------------------------------------------------------
    ' ----------- Éstas son para los listados------------------
    Public ruta_informe_base As String
    Public numero_listado As Integer
    Public tipo_listado As String
    Public codigo_listado As String
    Public tipo_seleccion As String
    Public capitulo_inicial As Integer
    Public capitulo_final As Integer
    Public ruta_logo As String
    Public listado_conjunto As Boolean = False
    Public pegado_especial As Boolean
    Public codigo_especial As String
    Public codigo_capitulo_pruebas As String
    Public codigo_destino As String
    Public numero_lineas_pegadas As Integer
    Public numero_partidas_pegadas As Integer
    Public imagen_visor As String
    Public ruta_automatico_temporal As String
    Public numSU As Integer = 0
    Public proceso_completado As Boolean = False
    Public proceso_cancelado As Boolean = False
    Public usar_tiemposNORNEDOR As Boolean
    Public tipo_fecha As String
    Public con_archivos_adjuntos As Boolean
    Public con_observaciones As Boolean


    ''' <summary>
    ''' Bound 25 gives 26 elements, indexes 0 to 25.
    ''' </summary>
    Public opciones(25) As String
    Public avisos As Integer = 0

    ''' <summary>
    ''' Built once when the module initializes, from the executable's folder. The trailing backslash
    ''' lets a file name be appended directly.
    ''' </summary>
    Public directorio_copias_seguridad As String = My.Application.Info.DirectoryPath & "\Temp\copias_seguridad\"
    ''' <summary>
    ''' Bound 9 gives 10 entries, indexes 0 to 9.
    ''' </summary>
    Public archivos_recientes(9) As String

    Public Const PI = 3.1415926
    ''' <summary>
    ''' Every word is enclosed in angle brackets, so searching for "&lt;" &amp; word &amp; "&gt;"
    ''' matches a whole entry only; for example "&lt;un&gt;" does not match inside "&lt;uno&gt;".
    ''' </summary>
    Public Const palabras_comunes = "<un><uno><una><unos><unas><de><del><con><al><no><si><y><o><en><este><el><la><los><las><mi><tu><su><mis><tus><sus><desde><hasta><que><como>"

    Public numUndo As Integer
    Public numRedo As Integer
    Public numMove As Integer
    Public numGo As Integer
    Public numDH_subId As Integer 'Cuenta los Deshacer/Rehacer entre varios bookmarks, niveles
    Public simbolo_decimal As String
    Public separador_miles As String
    Public error_en_expresion As Boolean

    Public dp_comparadas As String = "" ' lista de las dos dps cuyas diferencias serán seleccionadas, separados por /

    ' --------------moneda extranjera-------------------
    Public error_en_generacion As Boolean

    ' --------------------------------------------------

    Public arbol_precios_cargado As Boolean
    Public busqueda_activada As Boolean
    Public plan_tiempos_activado As Boolean
    Public vista_conceptos_activada As Boolean
    Public texto_estado As String
    Public contiene_referencia_ciclica As Boolean
    Public partidas_referenciadas As String
    Public codigo_indice As String
    Public codigo_construcciones As String
    Public nombre_indice As String
    Public nombre_construcciones As String

    Public CCconcepto As Long = 0 'CC.Codigo del concepto para Calculo de Costes
    Public CCorigen As String = "" 'BC)Base C)Comunidad P)Proyecto

    ' --------------------------------------------------
    'PARA PRESUPUESTO AUTOMATICO
    Public codigo_opciones As String
    Public base_tipo As String
    Public tabla_tipo As String
    Public total_opciones As Integer
    Public ruta_tipo As String
    Public precio_automatico As Integer
    Public total_preguntas As Integer
    Public total_superficies As Integer
    Public total_calidades As Integer
    Public total_trabajos As Integer

    ''' <summary>
    ''' Declared without bounds, so each array is Nothing until some code sizes it with ReDim or
    ''' assigns one.
    ''' </summary>
    Public respuestas() As String
    Public superficies() As String
    Public calidades() As String
    Public trabajos() As String
    Public valores(,) As String
    '-------------------------------------------
    Public sesion_iniciada As Boolean
    Public sesion_certificada As Boolean
    Public certificacion_modificada As Boolean
    Public generacion_correcta As Boolean

    Public hora_backup As Date
    Public texto_conceptos_enviados As String

    Public opciones_auto As String
    Public opciones_gen_auto As String

    Public archivo_original As String

    ''' <summary>
    ''' A single stream shared by all callers; nothing in this module opens or closes it.
    ''' </summary>
    Public pmtfs As FileStream
    Public opciones_automatico As String

    Public Const PMTv0 = 0 'antes de que existiera la marca de versión
    Public Const PMTv3 = 3 'hasta 2010 no trabajaba con textos largos
    Public Const PMTv5 = 5 'hasta v8 trabajabajaba con módulos adicionales int32=4 bytes    
    Public Const PMTv6 = 6 'hasta v8 trabajabajaba con módulos adicionales long=8 bytes
    Public Const PMTv7 = 7 'v9 incluyó textos descriptivos de las partidas    
    '-------------------------------------------

    Public ejecutando_en_background As Boolean = False
    ''' <summary>
    ''' Created when the module initializes but not opened. The same two Recordset instances are
    ''' shared by every caller, so reopening one that is already open needs a Close first.
    ''' </summary>
    Public rst_conceptos As New Recordset
    Public rst_descomposiciones As New Recordset

    Public agregando_bc3 As Boolean = False
    Public generando_auto_online As Boolean = False

    ''' <summary>
    ''' Column tipo of LineasMedicion/LineasCertificacion: 3 a formula line (as BC3 type "3"), 0 a
    ''' normal one.
    ''' </summary>
    Public Enum ETipoLinea
        Normal = 0
        Formula = 3
    End Enum

    ''' <summary>
    ''' Column modificado of a certification line edited while no certification is open.
    ''' </summary>
    Public Enum STATE
        ACTUALIZADO = 1
    End Enum

    ''' <summary>
    ''' Attachment position of the documents the BC3 import adds: the specifications go first.
    ''' </summary>
    Public Enum BC3_Ficheros_Adjuntos
        AdPliegosCondiciones = 1
    End Enum

End Module
