' Hosts the main budget grid window as an MDI child of frmMain and runs the open budget's lifetime
' through the form's events. Load reads the budget's view options and certification number,
' formats the grid, switches the menus on, restores the go-to and undo histories and only then
' shows the grid. Resize refits the columns once loading is over. FormClosing may offer to save a
' modified working copy, then writes back the dataset and histories and closes the dependent
' windows. FormClosed switches the menus off, releases the budget file and deletes its .cap lock.
' The isOpening flag, true from construction until Load ends, keeps Resize away from a grid that
' is not formatted yet.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso keeps components from being touched when disposing is False, as on the finalizer
        ' path, or when the designer created no container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Form is disposed in every case, whether or not the container existed.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on event handlers bind to these controls, so replacing one
    ''' at run time moves its handlers with it.
    ''' </summary>
    Friend WithEvents tmrChangeCap As System.Windows.Forms.Timer
    Friend WithEvents mnuOpcionesRejilla As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOpcionesRejillaCortar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaCopiar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaPegar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSpecialPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpcionesRejillaInsertar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaEliminar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpcionesRejillaSuma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaEnviar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaNaturaleza As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNaturaleza0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaObservaciones As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaImportancia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportanciaAlta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportanciaMedia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportanciaBaja As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpcionesRejillaContieneSubcapitulos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaContienePartidas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaCapitulo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaPartida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaTransformar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaAplicarPorcentaje As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrDoubleClick As System.Windows.Forms.Timer
    Friend WithEvents tmrEditOpen As System.Windows.Forms.Timer
    Friend WithEvents flpSubirNivel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btSubir As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuOpcionesRejillaImprimirDetalles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbPredict As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mnuOpcionesRejillaMover As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaSeparator1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The C1FlexGrid control is the budget grid itself. Load keeps it hidden until the first view
    ''' has been drawn.
    ''' </summary>
    Friend WithEvents FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents mnuOpcionesRejillaModificarPrecioP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaActaPC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrResize As System.Windows.Forms.Timer
    Friend WithEvents tmrNewRow As System.Windows.Forms.Timer
    Friend WithEvents mnuOpcionesRejillaAdjuntarArchivos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportanciaFabricante As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrBackup As System.Windows.Forms.Timer
    Friend WithEvents flpBotones As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents tsBotones As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMaximizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRestaurar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSubir As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBajar As System.Windows.Forms.ToolStripButton
    Friend WithEvents tmrPredict As System.Windows.Forms.Timer
    Friend WithEvents mnuOpcionesRejillaBuscarAps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpcionesRejillaColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmBlanco As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAmarillo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmNaranja As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRosa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRojo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVerde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAzul As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCyan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMagenta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMarron As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmNegro As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' This is true from construction until Load has finished or failed. Resize reads it to skip
    ''' column fitting while the form is still being built.
    ''' </summary>
    Public isOpening As Boolean = True
    Public isClosing As Boolean = False
    Public id_linea_actual As Long
    Private row_actual, col_actual As Integer

    Private fila_sel, fila_add, fila_anterior As Integer

    Private texto_anterior, texto_anterior_categoria, texto_anterior_propiedad As String

    Public vista_capitulos As Boolean = False
    Public vista_partidas As Boolean = False

    Private seleccionando_filas As Boolean = False
    Private editando_celda As Boolean = False
    Private editando_celda_propiedad As Boolean = False
    Private editando_celda_categoria As Boolean = False
    Private cargando_datos As Boolean = False
    Private click_out As Boolean = False
    Private insertando_fila_vacia As Boolean = False
    Private visibilidad_codigo As Boolean = True
    Private columnas_rejilla As String

    Private con_factor As Boolean = False
    Private seleccionando_codigo As Boolean = False

    ''' <summary>
    ''' FormClosing holds the user's answer to the save question here. It stays No when no question
    ''' was asked.
    ''' </summary>
    Private guardar_cambios As DialogResult
    Private idx_click As Boolean = False

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    ''' <summary>
    ''' Opens the budget view at its root: menus on, go-to and undo history back from the file.
    ''' </summary>
    Private Sub frmGrid1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.MdiParent = frmMain
            ' Both the grid path and the position path start at the root "/", so the budget always
            ' opens at its top level.
            ruta_grid1 = "/"
            ruta_pos1 = "/"
            ' The budget's own view options and certification number, as the View menu and frmNextCert store them;
            ' a column the budget stores no choice for follows the general configuration.
            con_columnas_tipo = pmt.GetOtrosDatos("con_columnas_tipo", GetSetting("NORNEDOR", "Settings", "VerColumnaTipo", "SI")) = "SI" : con_columnas_real = pmt.GetOtrosDatos("con_columnas_real", GetSetting("NORNEDOR", "Settings", "VerColumnaReal", "SI")) = "SI"
            ' Unlike the other three columns, con_columnas_ta has no general setting to fall back
            ' on. A budget that stores no choice for it therefore shows the column.
            con_columnas_cert = pmt.GetOtrosDatos("con_columnas_cert", GetSetting("NORNEDOR", "Settings", "VerColumnaCertificado", "SI")) = "SI" : con_columnas_ta = pmt.GetOtrosDatos("con_columnas_ta", "SI") = "SI"
            ' Val reads only the leading number, so "12a" gives 12. Text with no leading number,
            ' or the default "0", gives certification 0.
            num_cert = CInt(Val(pmt.GetOtrosDatos("numCert", "0")))
            ' The grid format must exist before the menus and the view are filled. ActualizarVista
            ' and ConfigurarAnchoColumnas work on the columns it sets up.
            InicializarFormatoRejilla()
            ActivarMenusBotones()
            RecuperarHistoricoGoto()
            ' The undo history is restored before the counters on the next line are reset, so both
            ' the undo and the redo counts start at 0 after loading.
            RecuperarDeshacerHistorico()
            numUndo = 0 : numRedo = 0 : grabar_deshacer = True ' undo starts empty and recording
            ' isOpening is cleared before the first view is drawn, so any Resize raised from here
            ' on refits the columns.
            isOpening = False
            ActualizarVista(2, 0)
            ' The grid is made visible only after ActualizarVista, so the empty, unformatted grid
            ' is never shown.
            FlexGrid.Visible = True
            ColocarGrids()
        Catch ex As Exception
            ' A failed load still clears the flag, so later resizes keep working on whatever was
            ' loaded.
            isOpening = False
            AddLog("frmGrid1.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub frmGrid1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not isOpening Then ConfigurarAnchoColumnas()
    End Sub

    ''' <summary>
    ''' Working on a copy (guardarLive "NO"), unsaved changes are offered for saving; then the
    ''' histories and the recent-files list are kept and the budget's other windows closed.
    ''' </summary>
    Private Sub frmGrid1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The long text and the notes save their pending edit on closing, before the question that counts it.
            For Each nombre As String In New String() {"frmLongText", "frmNotes"}
                ' A form is closed only if isOpen finds it by name, so a window that is not open
                ' is simply skipped.
                If isOpen(nombre) Then Application.OpenForms(nombre).Close()
            Next
            guardar_cambios = DialogResult.No
            ' The question is asked only when both are true: the working path differs from the
            ' original, and the budget is marked modified.
            If pmt.rutaPresupuesto <> pmt.rutaOriginal And presupuesto_modificado Then
                guardar_cambios = MessageBox.Show("¿Desea guardar los cambios realizados en " & pmt.titulo & "?", "NORNEDOR", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If guardar_cambios = DialogResult.Cancel Then
                    ' Cancel keeps the window open and leaves before anything is written. The
                    ' histories, the dataset and the recent-files list stay untouched.
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            UpdateDataSetPMT()
            GuardarHistoricoGoto()
            GuardarHistoricoDeshacer()
            ' Clicking frmMain's Save menu item runs the same save path as the menu, after the
            ' histories are already stored.
            If guardar_cambios = DialogResult.Yes Then frmMain.mnuFileSave.PerformClick()
            ActualizarArchivosRecientes()
            ' The budget's other grid and planning windows are closed last, after its data has
            ' been written back.
            For Each nombre As String In New String() {"frmGrid2", "frmGridM", "frmGridC", "frmSpecialView", "frmTimePlanning"}
                If isOpen(nombre) Then Application.OpenForms(nombre).Close()
            Next
        Catch ex As Exception
            ' A failure is only logged. e.Cancel is not set, so the form still closes.
            AddLog("frmGrid1.FormClosing: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Menus off, the budget file closed and its .cap lock released; the next budget starts unmodified.</summary>
    Private Sub frmGrid1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            DesactivarMenusBotones()
            presupuesto_modificado = False
            ' The base check, hidden when left (its Close only hides it), goes with the base, and so does "Ver errores".
            If isOpen("frmBaseCheck") Then frmBaseCheck.Dispose()
            frmMain.btVerPruebas.Visible = False
            Dim ruta_cap As String = pmt.rutaOriginal & ".cap"
            pmt.Cerrar()
            ' pmtfs may already be Nothing. Setting it to Nothing afterwards leaves no stream for
            ' the next budget to find.
            If pmtfs IsNot Nothing Then pmtfs.Close()
            pmtfs = Nothing
            ' The .cap lock file is deleted only after pmt.Cerrar and the stream close have run.
            EliminarArchivo(ruta_cap)
        Catch ex As Exception
            ' An exception in an earlier step skips the steps after it, including deleting the
            ' lock file, and is only logged.
            AddLog("frmGrid1.FormClosed: " & ex.Message)
        End Try
    End Sub


End Class
