<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmTimePlanning
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer adds no container-owned components, so the
        ' check avoids a null reference. Managed components are only disposed when called from
        ' Dispose, not from finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must run on both paths, including when disposing is False, so the form's
        ' window handle is always released.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents flpBotonesConfig As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbCerrarConfig As System.Windows.Forms.ToolStripButton
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents cbVistaPrevia As System.Windows.Forms.CheckBox
    Friend WithEvents btMaximizarVistaPrevia As System.Windows.Forms.Button
    Friend WithEvents btRestaurarVistaPrevia As System.Windows.Forms.Button

    ''' <summary>
    ''' This starts True, so it stays True until code resets it.
    ''' </summary>
    Dim isOpening As Boolean = True
    Dim readingHitos As Boolean = False
    ''' <summary>
    ''' Until assigned, this holds Date's default, midnight on 1 January of year 1, not today's
    ''' date.
    ''' </summary>
    Public fecha_seleccionada As Date
    Dim readingFechas As Boolean = False

    Dim id_capitulo_actual As Long = 0

    Public fila_actual As Integer
    ''' <summary>
    ''' The array is Nothing until something assigns it, so callers must check for Nothing before
    ''' reading its length or items.
    ''' </summary>
    Public tiemposHTML() As String

    ''' <summary>
    ''' The control fields are Nothing until InitializeComponent assigns them, so any setup that
    ''' touches controls must come after this call.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

End Class
