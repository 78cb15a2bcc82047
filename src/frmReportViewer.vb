' Shows a Crystal Reports listing chosen by the shared codigo_listado and numero_listado values,
' and lets the user print or export it. CargarListado loads the same .rpt file into two documents.
' report_document is the one shown and is used for PDF and some Excel exports. rd_export is used
' for the HTML, RTF and template-based Excel exports. Both are bound to the same data and get the
' same margin and logo edits, so the exports look like the preview. While the viewer is open, the
' main menu and toolbar are disabled; closing the form re-enables the menu items, and the back
' button reopens the options form for the listing.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO

''' <summary>
''' Holds no report state of its own apart from the margins and the load flag; the documents, the
''' dataset, the listing code and the listing number are shared values that must be set before the
''' form is created.
''' </summary>
Public Class frmReportViewer

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub


    ''' <summary>
    ''' The four margins are stored in twips, the unit of Crystal PageMargins, after
    ''' ConfigurarMargenes converts them from centimetres. They stay at zero when that method is not
    ''' run, which is the case for negative listing numbers and for LC1.
    ''' </summary>
    Private margen_inferior As Decimal
    Private margen_superior As Decimal
    Private margen_izquierdo As Decimal
    Private margen_derecho As Decimal
    ''' <summary>
    ''' Set only by the outer catch of CargarListado, so Load can skip sizing, disabling the menu
    ''' and showing a form that has already been closed.
    ''' </summary>
    Private error_carga As Boolean

    ''' <summary>
    ''' Undoes what Load did: it restores the environment and turns every top menu item back on.
    ''' This also runs when the back button closes the form before opening an options form.
    ''' </summary>
    Private Sub frmReportViewer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ActivarEntorno()

        For i As Integer = 0 To frmMain.msMainMenu.Items.Count - 1
            frmMain.msMainMenu.Items.Item(i).Enabled = True
        Next

        ColocarGrids()
    End Sub

    ''' <summary>
    ''' The form is kept hidden, and DoEvents is pumped, while the report files load and bind, so no
    ''' half-built viewer is painted.
    ''' </summary>
    Private Sub frmReportViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Visible = False
        My.Application.DoEvents()

        ' Collapses the main window's status bar, which gives the viewer more height.
        frmMain.ssBarraEstado.Height = 0

        '
        ' Cargamos el listado indicado
        '
        CargarListado()
        ' Only a thrown exception sets error_carga. An unknown listing code just shows a message
        ' and returns, so Load still goes on to size and show the form.
        If error_carga Then Exit Sub
        My.Application.DoEvents()
        '
        ' Tamaños
        '
        Me.WindowState = FormWindowState.Normal
        Me.Left = 0
        Me.Top = 0
        ' Docks the viewer at the top left of the MDI area, as wide as the grid form. Its height
        ' is the main window's height less 95, so a main window 800 high gives 695.
        Me.Width = frmGrid1.Width
        Me.Height = frmMain.Bounds.Height - 95
        '
        ' Desactivamos el menú
        '
        DesactivarEntorno()
        ' Every top menu item and the toolbar are disabled so no other command can run while a
        ' report is previewed. FormClosed re-enables the menu items.
        For i As Integer = 0 To frmMain.msMainMenu.Items.Count - 1
            frmMain.msMainMenu.Items.Item(i).Enabled = False
        Next
        frmMain.tsBotones.Enabled = False
        '
        ' Mostramos el form
        '
        Me.Show()
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Keeps the four buttons anchored to the right edge. With the non-Vista offsets and a width of
    ''' 1000, Cerrar sits at 927, Exportar at 847, Imprimir at 767 and Volver at 701, so each step
    ''' is 80 apart except the last, which is 66.
    ''' </summary>
    Private Sub frmReportViewer_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        '
        ' Ajustamos la posición de los botones
        '
        If windows_vista Then
            btCerrar.Left = Me.Width - 80
            btExportar.Left = Me.Width - 160
            btImprimir.Left = Me.Width - 240
            btVolver.Left = Me.Width - 306
        Else
            btCerrar.Left = Me.Width - 73
            btExportar.Left = Me.Width - 153
            btImprimir.Left = Me.Width - 233
            btVolver.Left = Me.Width - 299
        End If
    End Sub

    '
    ' Carga el listado próximo a visualizar en el reportviewer
    '
    Public Sub CargarListado()
        ' Picks the .rpt file and window caption from codigo_listado, loads the file into both
        ' documents, binds data, applies layout tweaks and subreports, then hands report_document
        ' to the viewer. Any exception marks the load as failed and closes the form.
        Try
            '
            ' Comprobamos el código del listado
            '
            Dim codigo_ruta As String
            Dim ruta As String
            ' All layouts are read from the Listados folder beside the executable.
            codigo_ruta = My.Application.Info.DirectoryPath + "\Listados\"
            ' Several codes share one layout and differ only in caption, for example MD and CD
            ' both use the mediciones file. The data in informe_ds is what tells them apart.
            Select Case codigo_listado
                Case "NTCI"
                    ruta = codigo_ruta + "nornedor.ntci.rpt"
                    Me.Text = " Oferta NTCI"
                Case "MD"
                    ruta = codigo_ruta + "nornedor.mediciones.rpt"
                    Me.Text = " Listado de mediciones y presupuestos"
                Case "CO"
                    ruta = codigo_ruta + "nornedor.mediciones_compacto.rpt"
                    Me.Text = " Listado de mediciones y presupuestos (formato compacto)"
                Case "MC"
                    ' numero_listado -2 selects the preoc layout instead of the nornedor one; DD
                    ' does the same for -3 and -4.
                    If numero_listado = -2 Then
                        ruta = codigo_ruta + "preoc.unitarios.rpt"
                    Else
                        ruta = codigo_ruta + "nornedor.mediciones_compacto.rpt"
                    End If
                    Me.Text = " Listado de mediciones y presupuestos (formato compacto)"
                Case "RM"
                    ruta = codigo_ruta + "nornedor.resumen_complejo.rpt"
                    Me.Text = " Hoja resumen del presupuesto"
                Case "RY"
                    ruta = codigo_ruta + "nornedor.resumen_proyecto.rpt"
                    Me.Text = " Resumen de presupuestos de un proyecto"
                Case "CD"
                    ruta = codigo_ruta + "nornedor.mediciones.rpt"
                    Me.Text = " Listado de certificaciones"
                Case "CC"
                    ruta = codigo_ruta + "nornedor.mediciones_compacto.rpt"
                    Me.Text = " Listado de certificaciones (formato compacto)"
                Case "RC"
                    ruta = codigo_ruta + "nornedor.resumen_complejo.rpt"
                    Me.Text = " Hoja resumen de la certificación"
                Case "FC"
                    ruta = codigo_ruta + "nornedor.factura.rpt"
                    Me.Text = " Factura de la certificación"
                Case "PC"
                    ruta = codigo_ruta + "nornedor.comparativo.rpt"
                    Me.Text = " Presupuesto comparativo"
                Case "RP"
                    ruta = codigo_ruta + "nornedor.resumen_comparativo.rpt"
                    Me.Text = " Resumen del presupuesto comparativo"
                Case "DU"
                    ruta = codigo_ruta + "nornedor.unitarios.rpt"
                    Me.Text = " Detalle de los precios unitarios"
                Case "DA"
                    ruta = codigo_ruta + "nornedor.descompuestos.rpt"
                    Me.Text = " Detalle de los precios auxiliares"
                Case "DD"
                    If numero_listado = -3 Then
                        ruta = codigo_ruta + "preoc.auxiliares.rpt"
                    ElseIf numero_listado = -4 Then
                        ruta = codigo_ruta + "preoc.descompuestos.rpt"
                    Else
                        ruta = codigo_ruta + "nornedor.descompuestos.rpt"
                    End If
                    Me.Text = " Detalle de los precios descompuestos"
                Case "UC"
                    ruta = codigo_ruta + "nornedor.ultima_certificacion.rpt"
                    Me.Text = " Resumen de la última certificación"
                Case "LO"
                    ruta = codigo_ruta + "nornedor.observaciones.rpt"
                    Me.Text = " Listado de observaciones y archivos adjuntos"
                Case "IP"
                    ruta = codigo_ruta + "nornedor.detalles_partida.rpt"
                    Me.Text = " Detalles de la partida"
                Case "CP"
                    ruta = codigo_ruta + "nornedor.comparativa2presupuestos.rpt"
                    Me.Text = " Comparativa de presupuestos"
                Case "CT"
                    ruta = codigo_ruta + "nornedor.comparativa3presupuestos.rpt"
                    Me.Text = " Comparativa de presupuestos"
                Case "AP"
                    ruta = codigo_ruta + "nornedor.precio_contradictorio.rpt"
                    Me.Text = " Acta de precio contradictorio"
                Case "OA"
                    ruta = codigo_ruta + "nornedor.opciones_auto.rpt"
                    Me.Text = " Opciones de la obra"
                Case "PA"
                    ruta = codigo_ruta + "preoc.partidas_auto.rpt"
                    Me.Text = " Partidas del presupuesto automático"
                Case "VC"
                    ruta = codigo_ruta + "nornedor.conceptos.rpt"
                    Me.Text = " Listado de conceptos"
                Case "CTE"
                    ruta = codigo_ruta + "preoc.cte.rpt"
                    Me.Text = " Codigo Técnico de la Edificación"
                Case "INF"
                    ruta = codigo_ruta + "preoc.informes.rpt"
                    Me.Text = " Informes"
                Case "NOR"
                    ruta = codigo_ruta + "preoc.normativa.rpt"
                    Me.Text = " Normativa"
                Case "PLG"
                    ruta = codigo_ruta + "preoc.pliego_condiciones.rpt"
                    Me.Text = " Pliegos de condiciones"
                Case "DPR"
                    ruta = codigo_ruta + "preoc.documentacion_proyecto.rpt"
                    Me.Text = " Documentación de proyecto"
                Case "PYM"
                    ruta = codigo_ruta + "preoc.pymes.rpt"
                    Me.Text = " PYMES"
                Case "LC1"
                    ruta = codigo_ruta + "nornedor.conjunto1.rpt"
                    Me.Text = "Listado conjunto resumen + mediciones"
                ' An unknown code leaves ruta unset, so it returns here before any Load call.
                Case Else
                    MessageBox.Show("Error al cargar el listado: (código incorrecto)", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
            End Select
            '
            ' Carga el listado en la variable con el report document
            ' 
            report_document.Load(ruta)
            rd_export.Load(ruta)

            ' These loops spin the message queue until each document reports that it is loaded, so
            ' no data binding happens against a partly opened report.
            While Not report_document.IsLoaded
                My.Application.DoEvents()
            End While
            While Not rd_export.IsLoaded
                My.Application.DoEvents()
            End While

            ' Si la informacion esta separada en varios XML, externalizamos los orígenes de datos
            If codigo_listado = "LC1" Then
                report_document.SetDataSource(informe_ds)
                rd_export.SetDataSource(informe_ds)
            ElseIf codigo_listado = "NTCI" Then
                If ExisteArchivo(ruta_informe_base + ".xml") = True Then
                    For i As Integer = 0 To report_document.Database.Tables.Count - 1
                        report_document.Database.Tables.Item(i).Location = ruta_informe_base + ".xml"
                    Next
                End If
            Else
                report_document.SetDataSource(informe_ds)
            End If

            '
            ' Si el informe incluye subreports, estos tienen un tratamiento diferente
            '
            If codigo_listado = "LC1" Then
                report_document.VerifyDatabase()
                ConfigurarLogotipo()
            Else
                report_document.VerifyDatabase()
                rd_export.SetDataSource(informe_ds)

                ' Para el resto de informes
                If Not informe_ds.Tables("Preferencias") Is Nothing Then
                    rd_export.Database.Tables("Preferencias").Fields.Dispose()
                    rd_export.Database.Tables("Preferencias").SetDataSource(informe_ds.Tables("PreferenciasSP"))
                End If

                rd_export.VerifyDatabase()
                ' Margins must come before the logo, because the centred and right-aligned logo
                ' positions are computed from the margin fields.
                If numero_listado >= 0 Then
                    ConfigurarMargenes()
                End If
                If numero_listado >= 0 Then
                    ConfigurarLogotipo()
                End If
            End If

            ' These subreport and image steps run after margins are set, because ConfigurarImagen
            ' centres its picture using the margin fields.
            If codigo_listado = "IP" Then
                '
                ' Para el informe IP inyectamos subreports de líneas de descomposición y medición
                '
                CargarSubreportsDetalles()
                ConfigurarImagen()
            ElseIf codigo_listado = "AP" Then
                '
                ' Para el informe AP inyectamos subreports de líneas de descomposición y medición
                '
                CargarSubreportsAPC()
            ElseIf codigo_listado = "RM" Then
                ConfigurarImagen()
            ElseIf codigo_listado = "LC1" Then
                CargarSubreportsLC1()
            End If

            '
            ' Finalmente, mostramos
            '
            Try
                ' Only the assignment to the viewer is guarded here. A failure shows an XML error
                ' but does not mark the load as failed, so the form is still shown, possibly
                ' empty.
                CrystalReportViewer1.ReportSource = report_document
            Catch ex As Exception
                MessageBox.Show("Error al cargar el archivo XML", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Me.Show()
            ' Jumping to the last page and back leaves the viewer on page one after it has paged
            ' through the whole report.
            CrystalReportViewer1.ShowLastPage()
            CrystalReportViewer1.ShowFirstPage()
            ' The comparative and automatic-items layouts are wider, so they open zoomed to page
            ' width. Trial users get 150 percent; everyone else keeps the viewer default.
            If codigo_listado = "PC" Or codigo_listado = "CP" Or codigo_listado = "CT" Or codigo_listado = "PA" Then
                CrystalReportViewer1.Zoom(1)
            Else
                If isTryUser Then
                    CrystalReportViewer1.Zoom(150)
                End If
            End If
        Catch ex As Exception
            ' error_carga is set before Close so that, once control returns to Load, Load exits
            ' instead of showing the form.
            error_carga = True
            Me.Close()
            AddLog("frmReportViewer.CargarListado: " + ex.Message)
            MessageBox.Show("Error cargando la vista previa. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>
    ''' Repoints the first table of each of the three subreports used by the IP layout to
    ''' ruta_informe_base, without the .xml suffix, and verifies each one so it reads that data when
    ''' the report renders. The subreport names must match the names in the .rpt file, or
    ''' OpenSubreport throws and CargarListado's catch closes the form.
    ''' </summary>
    Public Sub CargarSubreportsDetalles()
        Dim detalles, mediciones, certificaciones As ReportDocument

        detalles = report_document.OpenSubreport("lineas_descomposicion.rpt")
        detalles.Database.Tables.Item(0).Location = ruta_informe_base
        detalles.VerifyDatabase()

        mediciones = report_document.OpenSubreport("lineas_medicion.rpt")
        mediciones.Database.Tables.Item(0).Location = ruta_informe_base
        mediciones.VerifyDatabase()

        certificaciones = report_document.OpenSubreport("lineas_certificacion.rpt")
        certificaciones.Database.Tables.Item(0).Location = ruta_informe_base
        certificaciones.VerifyDatabase()
    End Sub

    ''' <summary>
    ''' Does the same for the four subreports of the AP layout. The memoria subreport comes first,
    ''' and any missing name aborts the load at that point.
    ''' </summary>
    Public Sub CargarSubreportsAPC()
        Dim descomposiciones, incidencias, mediciones, memoria As ReportDocument

        memoria = report_document.OpenSubreport("memoria_explicativa.rpt")
        memoria.Database.Tables.Item(0).Location = ruta_informe_base
        memoria.VerifyDatabase()

        descomposiciones = report_document.OpenSubreport("lineas_descomposicion.rpt")
        descomposiciones.Database.Tables.Item(0).Location = ruta_informe_base
        descomposiciones.VerifyDatabase()

        mediciones = report_document.OpenSubreport("lineas_medicion.rpt")
        mediciones.Database.Tables.Item(0).Location = ruta_informe_base
        mediciones.VerifyDatabase()

        incidencias = report_document.OpenSubreport("incidencias.rpt")
        incidencias.Database.Tables.Item(0).Location = ruta_informe_base
        incidencias.VerifyDatabase()
    End Sub

    ''' <summary>
    ''' Each subreport is bound just after its helper call, the summary after
    ''' CargarListado_ResumenMedicionesLC and the measurements after CargarListado_MedicionesLC.
    ''' This order has to be kept. Both documents get the same subreport bindings so the exports
    ''' match the preview.
    ''' </summary>
    Public Sub CargarSubreportsLC1()
        Dim mediciones, resumen As ReportDocument

        CargarListado_ResumenMedicionesLC()

        resumen = report_document.OpenSubreport("nornedor.resumen_complejo.lc1.rpt")
        resumen.SetDataSource(informe_ds)
        resumen.VerifyDatabase()
        rd_export.OpenSubreport("nornedor.resumen_complejo.lc1.rpt").SetDataSource(informe_ds)

        CargarListado_MedicionesLC()

        mediciones = report_document.OpenSubreport("nornedor.mediciones.lc1.rpt")
        mediciones.SetDataSource(informe_ds)
        mediciones.VerifyDatabase()
        rd_export.OpenSubreport("nornedor.mediciones.lc1.rpt").SetDataSource(informe_ds)
    End Sub

    ''' <summary>
    ''' Reads each margin in centimetres for the current listing number. A stored per-listing
    ''' setting is used first; otherwise the default is the entry at index numero_listado in the
    ''' space-separated default strings. The value is then converted to twips at 567 per centimetre
    ''' and applied to both documents.
    ''' </summary>
    Public Sub ConfigurarMargenes()
        '
        ' Definimos los valores por defecto para cada listado
        '
        Dim margenes_superior() As String = Split(MARGEN_SUP, " ")
        Dim margenes_inferior() As String = Split(MARGEN_INF, " ")
        Dim margenes_izquierdo() As String = Split(MARGEN_IZQ, " ")
        Dim margenes_derecho() As String = Split(MARGEN_DER, " ")

        ' Example: a stored value of 1,5 cm gives 850.5 twips. Convert.ToInt32 then rounds it to
        ' the even integer, 850.
        margen_superior = TDec(GetSetting("NORNEDOR", "CfgImp", "margSup" + CStr(numero_listado), _
           margenes_superior(numero_listado))) * 567
        margen_inferior = TDec(GetSetting("NORNEDOR", "CfgImp", "margInf" + CStr(numero_listado), _
           margenes_inferior(numero_listado))) * 567
        margen_izquierdo = TDec(GetSetting("NORNEDOR", "CfgImp", "margIzq" + CStr(numero_listado), _
           margenes_izquierdo(numero_listado))) * 567
        margen_derecho = TDec(GetSetting("NORNEDOR", "CfgImp", "margDer" + CStr(numero_listado), _
           margenes_derecho(numero_listado))) * 567

        Dim marg As New PageMargins
        marg.topMargin = Convert.ToInt32(margen_superior)
        marg.bottomMargin = Convert.ToInt32(margen_inferior)
        marg.leftMargin = Convert.ToInt32(margen_izquierdo)
        marg.rightMargin = Convert.ToInt32(margen_derecho)

        ' The same PageMargins object goes to both documents so the exports paginate like the
        ' preview.
        report_document.PrintOptions.ApplyPageMargins(marg)
        rd_export.PrintOptions.ApplyPageMargins(marg)
    End Sub

    ''' <summary>
    ''' Shows, scales and places the Picture1 logo object in both documents, or collapses it and
    ''' Section1 to zero height when the logo is off. Any exception is caught and dropped, so a
    ''' layout without Picture1 just keeps whatever changes were made before the failure.
    ''' </summary>
    Public Sub ConfigurarLogotipo()
        Try
            Dim ancho_hoja As Integer
            Dim ancho_logo As Integer

            ' Comprobamos los valores introducidos por el usuario
            Dim mostrar_logo As Boolean
            ' Online automatic generation never shows the logo. Otherwise the per-listing setting
            ' con_logo plus the listing number must be exactly "SI".
            If generando_auto_online Then
                mostrar_logo = False
            Else
                mostrar_logo = (GetSetting("NORNEDOR", "Variables", "con_logo" + CStr(numero_listado), "NO") = "SI")
            End If

            If mostrar_logo Then
                '
                ' Parámetros logotipo
                '
                If codigo_listado = "PC" Or codigo_listado = "CP" Or codigo_listado = "CT" Then
                    ancho_hoja = 15900
                Else
                    ancho_hoja = 10800
                End If
                '
                ' Aplicamos los valores por defecto
                '
                Dim escala As Decimal
                Dim x As Integer
                Dim align As String
                Dim factor As Decimal
                Dim alto_logo As Integer
                ' When imgLogoAll is "SI", the logo settings are global. Otherwise they come from
                ' the current work's own data. The scale is a percentage, so "80" becomes 0.8.
                If GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI" Then
                    align = GetSetting("NORNEDOR", "Variables", "imgLogoAlign", "Izquierda")
                    alto_logo = GetSetting("NORNEDOR", "Variables", "imgLogoHeight", "0")
                    ancho_logo = GetSetting("NORNEDOR", "Variables", "imgLogoWidth", "0")
                    escala = CDec(GetSetting("NORNEDOR", "Variables", "imgLogoEscala", "100")) / 100
                Else
                    align = pmt.GetOtrosDatos("imgLogoAlign", "Izquierda")
                    alto_logo = pmt.GetOtrosDatos("imgLogoHeight", "0")
                    ancho_logo = pmt.GetOtrosDatos("imgLogoWidth", "0")
                    escala = CDec(pmt.GetOtrosDatos("imgLogoEscala", "100")) / 100
                End If
                '
                ' Cambiamos el tamaño
                '
                factor = report_document.ReportDefinition.ReportObjects("Picture1").Height
                report_document.ReportDefinition.ReportObjects("Picture1").Height = Convert.ToInt32(factor * escala)
                rd_export.ReportDefinition.ReportObjects("Picture1").Height = Convert.ToInt32(factor * escala)
                factor = report_document.ReportDefinition.ReportObjects("Picture1").Width
                report_document.ReportDefinition.ReportObjects("Picture1").Width = Convert.ToInt32(factor * escala)
                rd_export.ReportDefinition.ReportObjects("Picture1").Width = Convert.ToInt32(factor * escala)
                '
                ' Aplicamos los ajustes definidos a la imagen
                '
                If ruta_logo.EndsWith(".jpg") Or ruta_logo.EndsWith(".jpeg") Then
                    factor = 5
                ElseIf ruta_logo.EndsWith(".bmp") Then
                    factor = 18
                Else
                    factor = 1
                End If
                factor *= escala
                alto_logo = Convert.ToInt32(alto_logo * factor)
                ancho_logo = Convert.ToInt32(ancho_logo * factor)

                ' Only sections whose first object is Picture1 are resized. Each keeps the logo
                ' height plus 150 so the picture is not clipped.
                For x = 0 To report_document.ReportDefinition.Sections.Count - 1
                    If report_document.ReportDefinition.Sections.Item(x).ReportObjects.Count > 0 Then
                        If report_document.ReportDefinition.Sections.Item(x).ReportObjects.Item(0).Name = "Picture1" Then
                            report_document.ReportDefinition.Sections.Item(x).Height = alto_logo + 150
                            rd_export.ReportDefinition.Sections.Item(x).Height = alto_logo + 150
                        End If
                    End If
                Next

                '
                ' Ajustamos la posición
                '
                If align = "Izquierda" Then
                    x = CInt(margen_izquierdo)
                    x = 400
                ElseIf align = "Centrado" Then
                    x = CInt(margen_izquierdo) + CInt((ancho_hoja - (CInt(margen_izquierdo) _
                        + CInt(margen_derecho) + ancho_logo)) / 2)
                Else
                    x = ancho_hoja - CInt(margen_derecho) - ancho_logo
                End If
                report_document.ReportDefinition.ReportObjects("Picture1").Left = x
                rd_export.ReportDefinition.ReportObjects("Picture1").Left = x
                ' The logo is pinned to the top of its section in both documents.
                report_document.ReportDefinition.ReportObjects("Picture1").Top = 0
                rd_export.ReportDefinition.ReportObjects("Picture1").Top = 0
            Else
                '
                ' Como no se quiere mostrar el logotipo, le damos el tamaño 0
                '
                report_document.ReportDefinition.ReportObjects("Picture1").Height = 0
                rd_export.ReportDefinition.ReportObjects("Picture1").Height = 0
                report_document.ReportDefinition.ReportObjects("Picture1").Width = 0
                rd_export.ReportDefinition.ReportObjects("Picture1").Width = 0
                report_document.ReportDefinition.Sections.Item("Section1").Height = 0
                rd_export.ReportDefinition.Sections.Item("Section1").Height = 0
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Centres the Picture2 image horizontally in both documents when the work's con_imagen value
    ''' is "SI". It uses the global image settings, the margin fields and a fixed sheet width of
    ''' 10800. Exceptions are dropped as in ConfigurarLogotipo.
    ''' </summary>
    Public Sub ConfigurarImagen()
        Try
            Dim ancho_hoja, ancho_imagen, alto_imagen, posicion_x As Integer
            Dim escala, factor As Decimal
            Dim ruta As String
            Dim mostrar_imagen As Boolean
            '
            ' Comprobamos los valores introducidos por el usuario
            '
            mostrar_imagen = (pmt.GetOtrosDatos("con_imagen", "NO") = "SI")
            If Not mostrar_imagen Then
                Exit Sub
            End If
            '
            ' Aplicamos los valores por defecto
            '
            ancho_hoja = 10800
            alto_imagen = GetSetting("NORNEDOR", "Variables", "imgHeight", "0")
            ancho_imagen = GetSetting("NORNEDOR", "Variables", "imgWidth", "0")
            ' The file name is lower-cased, so the extension test below matches .JPG as well as
            ' .jpg.
            ruta = GetSetting("NORNEDOR", "Variables", "imgName", "").ToLower
            escala = CDec(GetSetting("NORNEDOR", "Variables", "imgEscala", "100")) / 100
            '
            ' Cambiamos el tamaño
            '
            factor = report_document.ReportDefinition.ReportObjects("Picture2").Height
            report_document.ReportDefinition.ReportObjects("Picture2").Height = Convert.ToInt32(factor * escala)
            rd_export.ReportDefinition.ReportObjects("Picture2").Height = Convert.ToInt32(factor * escala)
            factor = report_document.ReportDefinition.ReportObjects("Picture2").Width
            report_document.ReportDefinition.ReportObjects("Picture2").Width = Convert.ToInt32(factor * escala)
            rd_export.ReportDefinition.ReportObjects("Picture2").Width = Convert.ToInt32(factor * escala)
            '
            ' Coeficiente de calidad aplicado en Crystal Reports a las imágenes
            '
            If ruta.EndsWith(".jpg") Or ruta.EndsWith(".jpeg") Then
                factor = 5
            ElseIf ruta.EndsWith(".bmp") Then
                factor = 18
            Else
                factor = 1
            End If
            factor *= escala
            alto_imagen = Convert.ToInt32(alto_imagen * factor)
            ancho_imagen = Convert.ToInt32(ancho_imagen * factor)
            '
            ' Ajustamos el ancho
            '
            posicion_x = CInt(margen_izquierdo) + CInt((ancho_hoja - (CInt(margen_izquierdo) + CInt(margen_derecho) _
                + ancho_imagen)) / 2)
            '
            ' Aplicamos los cambios al informe
            '
            report_document.ReportDefinition.ReportObjects("Picture2").Left = posicion_x
            rd_export.ReportDefinition.ReportObjects("Picture2").Left = posicion_x
        Catch ex As Exception
        End Try

    End Sub


    '
    ' Eventos. Tiras comiando de la botonera del informe
    '

    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        ' A still-open NTCI options form is closed along with the viewer.
        If isOpen("frmReportNTCI") Then
            frmReportNTCI.Close()
        End If
        Me.Close()
    End Sub

    Private Sub btExportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExportar.Click
        ' An index above zero means a subreport or drill-down tab is active, so the viewer's own
        ' export handles that view. On the main view, the custom menu is shown below the button at
        ' offset 10, 20.
        If CrystalReportViewer1.ActiveViewIndex > 0 Then
            CrystalReportViewer1.ExportReport()
        Else
            mnuExportOptions.Show(btExportar, 10, 20)
        End If

    End Sub

    ''' <summary>
    ''' Exports report_document to PDF and opens the file. This is blocked in the student build.
    ''' </summary>
    Private Sub mnuExportPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportPDF.Click
        Try
            If version_estudiantes Then
                MessageBox.Show("Opción no disponible en la versión demostrativa.", "NORNEDOR")
                Exit Sub
            End If
            '
            ' Abrimos el cuadro de diálogo
            '
            Dim dialogo As SaveFileDialog
            ' The dialog belongs to the main form and is shared with other exports, so title,
            ' filter, folder and file name are all set again on each use.
            dialogo = frmMain.sfdGuardar
            dialogo.Title = "Eliga el archivo destino de la exportación"
            dialogo.Filter = "Archivo PDF (*.pdf)|*.pdf"
            ' The initial folder is the last used one only when confUltimoDir is "SI". Otherwise
            ' it is the Presupuestos folder beside the executable.
            If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                dialogo.InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
            Else
                dialogo.InitialDirectory = My.Application.Info.DirectoryPath + "\Presupuestos\"
            End If
            Dim ext As String = ".pdf"
            ' The suggested name is the current work's title. A missing .pdf suffix is added
            ' whatever case the name is in.
            dialogo.FileName = pmt.titulo
            If dialogo.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            ElseIf dialogo.FileName = "" Then
                Exit Sub
            ElseIf Not dialogo.FileName.ToLower.EndsWith(ext) Then
                dialogo.FileName += ext
            End If
            ' An existing file is deleted only after the user confirms. If it is still there after
            ' the delete, for example because it is open elsewhere, the export stops rather than
            ' fail while writing.
            If ExisteArchivo(dialogo.FileName) Then
                If MessageBox.Show("PRECAUCIÓN:" + vbCrLf + "   " _
                    + "El archivo elegido ya existe. " _
                    + "¿Desea sobreescribirlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                Else
                    EliminarArchivo(dialogo.FileName)
                    If ExisteArchivo(dialogo.FileName) Then
                        MessageBox.Show("No se pudo crear el nuevo listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If
            ' PDF comes from report_document, the displayed document, not from rd_export.
            report_document.ExportToDisk(ExportFormatType.PortableDocFormat, dialogo.FileName)
            EjecutarArchivo(dialogo.FileName)
            dialogo = Nothing
        Catch ex As Exception
            AddLog("frmReportViewer.mnuExportPDF_Click: " + ex.Message)
            MessageBox.Show("Error al exportar el listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the PDF export, but it writes HTML 4.0 from rd_export.
    ''' </summary>
    Private Sub mnuExportHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportHTML.Click
        Try
            If version_estudiantes Then
                MessageBox.Show("Opción no disponible en la versión demostrativa.", "NORNEDOR")
                Exit Sub
            End If
            '
            ' Abrimos el cuadro de diálogo
            '
            Dim dialogo As SaveFileDialog
            dialogo = frmMain.sfdGuardar
            dialogo.Title = "Eliga el archivo destino de la exportación"
            dialogo.Filter = "Archivo HTML 4.0(*.htm)|*.htm"
            If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                dialogo.InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
            Else
                dialogo.InitialDirectory = My.Application.Info.DirectoryPath + "\Presupuestos\"
            End If
            Dim ext As String = ".htm"
            dialogo.FileName = pmt.titulo
            If dialogo.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            ElseIf dialogo.FileName = "" Then
                Exit Sub
            ElseIf Not dialogo.FileName.ToLower.EndsWith(ext) Then
                dialogo.FileName += ext
            End If
            Dim ruta_listado As FileInfo
            ruta_listado = New FileInfo(dialogo.FileName)
            ' The chosen folder is saved as the last-used folder before the overwrite prompt, so
            ' it is remembered even if the user declines to overwrite.
            SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", ruta_listado.DirectoryName)
            If ExisteArchivo(dialogo.FileName) Then
                If MessageBox.Show("PRECAUCIÓN:" + Chr(13) + Chr(9) _
                    + "El archivo elegido ya existe. " _
                    + "¿Desea sobreescribirlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                Else
                    EliminarArchivo(dialogo.FileName)
                    If ExisteArchivo(dialogo.FileName) Then
                        MessageBox.Show("No se pudo crear el nuevo listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If
            ' The HTML file is written from rd_export, the document with the Preferencias
            ' rebinding.
            rd_export.ExportToDisk(ExportFormatType.HTML40, dialogo.FileName)
            EjecutarArchivo(dialogo.FileName)
            dialogo = Nothing
        Catch ex As Exception
            AddLog("frmReportViewer.mnuExportHTML_Click: " + ex.Message)
            MessageBox.Show("Error al exportar el listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow again, writing RTF from rd_export.
    ''' </summary>
    Private Sub mnuExportWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportWord.Click
        Try
            If version_estudiantes Then
                MessageBox.Show("Opción no disponible en la versión demostrativa.", "NORNEDOR")
                Exit Sub
            End If
            '
            ' Abrimos el cuadro de diálogo
            '
            Dim dialogo As SaveFileDialog
            dialogo = frmMain.sfdGuardar
            dialogo.Title = "Eliga el archivo destino de la exportación"
            dialogo.Filter = "Archivo Word(*.rtf)|*.rtf"
            If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                dialogo.InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
            Else
                dialogo.InitialDirectory = My.Application.Info.DirectoryPath + "\Presupuestos\"
            End If
            Dim ext As String = ".rtf"
            dialogo.FileName = pmt.titulo
            If dialogo.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            ElseIf dialogo.FileName = "" Then
                Exit Sub
            ElseIf Not dialogo.FileName.ToLower.EndsWith(ext) Then
                dialogo.FileName += ext
            End If
            Dim ruta_listado As FileInfo
            ruta_listado = New FileInfo(dialogo.FileName)
            SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", ruta_listado.DirectoryName)
            If ExisteArchivo(dialogo.FileName) Then
                If MessageBox.Show("PRECAUCIÓN:" + Chr(13) + Chr(9) _
                    + "El archivo elegido ya existe. " _
                    + "¿Desea sobreescribirlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                Else
                    EliminarArchivo(dialogo.FileName)
                    If ExisteArchivo(dialogo.FileName) Then
                        MessageBox.Show("No se pudo crear el nuevo listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
            End If
            rd_export.ExportToDisk(ExportFormatType.RichText, dialogo.FileName)
            EjecutarArchivo(dialogo.FileName)
            dialogo = Nothing
        Catch ex As Exception
            AddLog("frmReportViewer.mnuExportWord_Click: " + ex.Message)
            MessageBox.Show("Error al exportar el listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Exports to Excel in one of two ways. For the measurement, decomposed-price and comparative
    ''' listings, with a listing number of zero or more, rd_export goes to a temporary file that
    ''' AbrirPlantillaEXCEL works from. Every other case exports report_document straight to the
    ''' chosen file and opens it.
    ''' </summary>
    Private Sub mnuExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportExcel.Click

        Try
            If version_estudiantes Then
                MessageBox.Show("Opción no disponible en la versión demostrativa.", "NORNEDOR")
                Exit Sub
            End If
            '
            ' Abrimos el cuadro de diálogo
            '
            Dim dialogo As SaveFileDialog
            Dim nombre_temporal As String
            dialogo = frmMain.sfdGuardar
            dialogo.Title = "Eliga el archivo destino de la exportación"
            dialogo.Filter = "Archivo Excel(*.xls)|*.xls"
            If GetSetting("NORNEDOR", "CfgUser", "confUltimoDir", "") = "SI" Then
                dialogo.InitialDirectory = GetSetting("NORNEDOR", "CfgUser", "ultimoDir", "")
            Else
                dialogo.InitialDirectory = My.Application.Info.DirectoryPath + "\Presupuestos\"
            End If
            Dim ext As String = ".xls"
            dialogo.FileName = pmt.titulo
            If dialogo.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            ElseIf dialogo.FileName = "" Then
                Exit Sub
            ElseIf Not dialogo.FileName.ToLower.EndsWith(ext) Then
                dialogo.FileName += ext
            End If
            Dim ruta_listado As FileInfo
            ruta_listado = New FileInfo(dialogo.FileName)
            SaveSetting("NORNEDOR", "CfgUser", "ultimoDir", ruta_listado.DirectoryName)
            ' The chosen path goes into the shared ruta_excel value, and the dialog reference is
            ' dropped before the overwrite check.
            ruta_excel = dialogo.FileName
            dialogo = Nothing
            If ExisteArchivo(ruta_excel) Then
                If MessageBox.Show("PRECAUCIÓN:" + Chr(13) + Chr(9) _
                    + "El archivo elegido ya existe. " _
                    + "¿Desea sobreescribirlo?", "NORNEDOR", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                Else
                    EliminarArchivo(ruta_excel)
                    If ExisteArchivo(ruta_excel) Then
                        MessageBox.Show("No se pudo crear el nuevo listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                End If
            End If
            '
            ' Exportamos a xls
            '
            If numero_listado >= 0 Then
                If codigo_listado = "MD" Or codigo_listado = "MC" Or codigo_listado = "CD" Or _
                    codigo_listado = "PC" Or codigo_listado = "DD" Or codigo_listado = "CP" Or codigo_listado = "CT" Then
                    ComprobarRequisitosExcel()
                    ' The temporary name is built from the current date and time with slashes,
                    ' colons and spaces removed, so each export gets its own file in
                    ' Temp\listados.
                    nombre_temporal = My.Application.Info.DirectoryPath + "\Temp\listados\excel_" + Now.ToString.Replace("/", "").Replace(":", "").Replace(" ", "") + ".xls"
                    rd_export.ExportToDisk(ExportFormatType.Excel, nombre_temporal)
                    ' The temporary path, the final path and the listing code are saved under
                    ' CfgXLS before AbrirPlantillaEXCEL is called.
                    SaveSetting("NORNEDOR", "CfgXLS", "ruta_tmp", nombre_temporal)
                    SaveSetting("NORNEDOR", "CfgXLS", "ruta_excel", ruta_excel)
                    SaveSetting("NORNEDOR", "CfgXLS", "codigo_listado", codigo_listado)
                    AbrirPlantillaEXCEL()
                Else
                    ' For LC1, the user is only advised to export the measurements listing
                    ' instead; the export still goes ahead.
                    If codigo_listado = "LC1" Then MessageBox.Show("Le recomendamos que exporte directamente el listado de mediciones a Excel para un resultado mejor", "NORNEDOR")
                    ' The wait cursor is set on the main form and put back after the export. An
                    ' exception skips the reset and goes straight to the catch.
                    frmMain.Cursor = Cursors.WaitCursor
                    report_document.ExportToDisk(ExportFormatType.Excel, ruta_excel)
                    frmMain.Cursor = Cursors.Default
                    EjecutarArchivo(ruta_excel)
                End If
            Else
                ' Exportación NTCI
                frmMain.Cursor = Cursors.WaitCursor
                report_document.ExportToDisk(ExportFormatType.Excel, ruta_excel)
                frmMain.Cursor = Cursors.Default
                EjecutarArchivo(ruta_excel)
            End If
        Catch ex As Exception
            AddLog("frmReportViewer.mnuExportExcel_Click: " + ex.Message)
            MessageBox.Show("Error al exportar el listado.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub btImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        ' Printing is blocked in the student build. Otherwise the viewer's print dialog prints the
        ' displayed report.
        If version_estudiantes Then
            MessageBox.Show("Opción no disponible en la versión demostrativa.", "NORNEDOR")
        Else
            CrystalReportViewer1.PrintReport()         ' Imprimimos directamente
        End If
    End Sub

    ''' <summary>
    ''' Closes the viewer, which re-enables the menu through FormClosed, and then shows the options
    ''' form that matches numero_listado. Numbers -3 to -1, and any number not listed, just close.
    ''' </summary>
    Private Sub btVolver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btVolver.Click
        Me.Close()
        Dim codigo As Integer = numero_listado
        Select Case codigo
            Case -3
            Case -2
            Case -1
            Case 0
                ' Listing 0 goes back to the NTCI options form while it is still open, and to the
                ' measurements form otherwise.
                If isOpen("frmReportNTCI") Then
                    frmReportNTCI.Show()
                Else
                    frmReportMDMC.Show()
                End If
            Case 1
                frmReportRM.Show()
            Case 2
                frmReportCDCC.Show()
            Case 3
                frmReportRC.Show()
            Case 4
                frmReportPC.Show()
            Case 5
                frmReportRP.Show()
            Case 6
                frmReportDU.Show()
            Case 7
                frmReportDA.Show()
            Case 8
                frmReportDD.Show()
            Case 9
                frmReportPT.Show()
            Case 10
                frmReportUC.Show()
            Case 11
                frmReportLO.Show()
            Case 12
                frmReportIP.Show()
            Case 13
                frmReportCPCT.Show()
            Case 14
                frmReportAP.Show()
            Case 15
                frmReportVC.Show()
            Case 16
                frmReportFC.Show()
            Case 17
                frmReportLI.Show()
            Case 18
                frmReportRY.Show()
        End Select
    End Sub

End Class
