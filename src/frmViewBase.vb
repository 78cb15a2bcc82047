<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmViewBase
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents mnuOpcionesAA_Adjuntar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbAdjuntos As System.Windows.Forms.ToolStripButton

    Private btAdjuntarOpening As Boolean = False
    Private tmp_ds As New DataSet 'datasets temporales
    Private dv As DataView 'catalogos

    ' Variables para el buscador
    Private id_concepto_seleccionado As Long
    ''' <summary>
    ''' Until a catalogue is loaded this holds the Date default, 1/1/0001, not a real catalogue
    ''' date.
    ''' </summary>
    Private fecha_catalogo As Date
    Private total_conceptos As Integer
    Private capitulos As String
    Private rutas_nodos As String
    Private numero_paginas As Integer
    ''' <summary>
    ''' Integer fields start at 0 and Boolean options at False until a search assigns them.
    ''' </summary>
    Private pagina_actual As Integer
    Private ocultar_rutas_repetidas As Boolean
    Private solo_palabras_completas As Boolean
    Private coincidir_mayusculas_minusculas As Boolean
    Private mostrar_capitulos As Boolean
    Private mostrar_partidas As Boolean
    Private mostrar_descompuestos As Boolean
    Private snode_font1 As New Font("Arial", 9, FontStyle.Bold)
    Private snode_font2 As New Font("Arial", 8, FontStyle.Regular)
    Private rutas() As String
    Private numero_rutas As Integer

    ' Variables para el visor de imagenes
    Private lista_imagenes() As String
    ''' <summary>
    ''' These arrays stay Nothing until first assigned, so reading Length or UBound before then
    ''' throws NullReferenceException.
    ''' </summary>
    Private lista_adjuntos() As String
    Private url_imagenes() As String
    Private url_adjuntos() As String
    Private nombre_imagenes() As String

    ' Opciones del visor de adjuntos
    Private adjuntos_top As Boolean = False

    ''' <summary>
    ''' Every control field is Nothing until InitializeComponent returns, so nothing may touch them
    ''' earlier in this constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when reached from the finalizer, where managed objects must not be
        ' touched, so the designer container is released only on an explicit Dispose. components
        ' stays Nothing when the designer added no components to it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, so the form's own window handle and child controls are
        ' released even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

End Class
