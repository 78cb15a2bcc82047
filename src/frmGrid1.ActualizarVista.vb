Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Math
Imports C1.Win.C1FlexGrid
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region "Control de la Vista de los Datos del FlexGrid"


    '     FlexGrid
    '
    '     Esta sección del código gestiona el control de la GUI de los distintos niveles 
    '     de agrupación: la obra completa (ruta = "/"), los capítulos y las partidas.


    '''--------------------------------------------------------------------------------
    ''' <summary> 
    ''' Función que realiza los cambios de visualización para mostrar
    ''' Partidas, Capítulos o conjunto raiz
    ''' </summary>
    '''--------------------------------------------------------------------------------
    Public Sub ActualizarVista(ByVal fila As Integer, _
                                Optional ByVal columna As Integer = 0)


        'Actualizamos los dataset anclados a memoria
        pmt.UpdateDataSet("Conceptos")
        pmt.UpdateDataSet("Descomposiciones")


        ' Top row is captured before the view is rebuilt, so the scroll position can be put back
        ' afterwards.
        scroll1 = FlexGrid.TopRow

        Dim id_padre As Long
        If ruta_grid1 = "/" Then
            'Estamos en la vista que muestra los capítulos. 
            id_padre = 0
            VistaCapitulos(id_padre, fila)
        Else
            id_padre = CLng(GetLastNode(ruta_grid1))
            ' When mixing is not allowed, a chapter that holds subchapters lists those subchapters
            ' instead of its line items.
            If Not permitir_mezclar And pmt.Concepto(id_padre).contieneSubcapitulos Then
                'Estamos en la vista que muestra los subcapítulos de capítulo.
                VistaCapitulos(id_padre, fila)
                vista_capitulos = True
            Else
                'Estamos en la vista que muestra las partidas.
                VistaPartidas(id_padre, fila)
                vista_capitulos = False
            End If
        End If

        ' The row's "idx" value is the line id. Zero means no line is selected, and the notes and
        ' status bar are then cleared below.
        id_linea_actual = TLng(FlexGrid.GetDataDisplay(fila, "idx"))


        ActualizarCaptionColumns()

        ' For rows 1 and 2, the grid keeps the position left by the rebuild.
        If fila > 2 Then
            FlexGrid.TopRow = scroll1
            FlexGrid.Row = fila
        End If
        ' Guardamos las posiciones actuales
        row_actual = FlexGrid.Row
        ' A column of 0 means none was given, so the cursor falls back to the "codigo" column.
        If columna = 0 Then
            col_actual = FlexGrid.Cols("codigo").Index
        Else
            col_actual = columna
        End If

        FlexGrid.Col = col_actual

        FlexGrid.Refresh()

        'Establece el alto de las filas según configuración
        FlexGrid.Rows.DefaultSize = CInt(GetSetting("NORNEDOR", "CfgUser", "confRowHeight", "18"))

        If id_linea_actual > 0 Then
            Dim part_selected As clsPartida
            part_selected = pmt.Partida(id_linea_actual)
            texto_anterior = FlexGrid.GetDataDisplay(row_actual, col_actual)
            Dim id_concepto_hijo As Long
            Dim cod_concepto_actual As String
            Dim texto_concepto_actual As String
            Dim texto_observaciones As String

            id_concepto_hijo = pmt.Partida(id_linea_actual).GetDataLong("hijo")
            Dim con_con As clsConcepto
            con_con = pmt.Concepto(id_concepto_hijo)
            cod_concepto_actual = con_con.GetDataCodigo
            texto_concepto_actual = con_con.GetDataTextoLargo

            texto_observaciones = part_selected.GetDataString("notas")

            ' The long-text id is the line's child concept, not the line itself.
            id_textolargo = id_concepto_hijo
            frmAA.tbObservaciones.Text = texto_observaciones
            frmMain.ActualizarBarraEstado(cod_concepto_actual, texto_concepto_actual)

        Else
            texto_anterior = ""
            id_textolargo = 0
            frmMain.ActualizarBarraEstado("", "")

        End If
        ' The attachments panel lists id_textolargo's files, so it reloads once that is set.
        frmAA.ActualizarAdjuntos("")
        ConfigurarAnchoColumnas()


        FlexGrid.Focus()
        FlexGrid.Refresh()
        Me.Focus()

    End Sub

#End Region


End Class
