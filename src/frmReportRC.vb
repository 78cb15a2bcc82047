' Holds the state of a Windows Forms window: text boxes and labels for amounts, decimal fields
' that start at zero, string fields, footer text and arrays of chapter amounts. The constructor
' builds the controls first and then attaches the window to frmMain as an MDI child. Dispose
' releases the component container before the base form cleans up.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReportRC
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbNP1 As System.Windows.Forms.TextBox
    Friend WithEvents lbNDE As System.Windows.Forms.Label
    Friend WithEvents tbImporteNDE As System.Windows.Forms.TextBox
    Friend WithEvents lbNPE As System.Windows.Forms.Label
    Friend WithEvents tbImporteNPE As System.Windows.Forms.TextBox
    Friend WithEvents lbNDC As System.Windows.Forms.Label
    Friend WithEvents tbImporteNDC As System.Windows.Forms.TextBox
    Friend WithEvents lbNPC As System.Windows.Forms.Label
    Friend WithEvents tbImporteNPC As System.Windows.Forms.TextBox

    Dim ded As Decimal = 0
    Dim gg As Decimal = 0
    Dim bi As Decimal = 0
    Dim ic As Decimal = 0
    Dim baja As Decimal = 0
    Dim ret As Decimal = 0
    Dim hdo As Decimal = 0
    Dim hdeo As Decimal = 0
    Dim ih As Decimal = 0
    ''' <summary>
    ''' Assigning the number 0 to a String converts it, so these four fields start as the text "0"
    ''' rather than Nothing.
    ''' </summary>
    Dim np1 As String = 0
    Dim np2 As String = 0
    Dim nd1 As String = 0
    Dim nd2 As String = 0
    ''' <summary>
    ''' Declared without a value, these footer strings stay Nothing until they are set.
    ''' </summary>
    Dim pieIzqTop As String
    Dim pieIzqBot As String
    Dim pieCenTop As String
    Dim pieCenBot As String
    Dim pieDerTop As String
    Dim pieDerBot As String
    Dim importeEjecucion As Decimal
    Dim importeDiferenciaDeducion As Decimal
    Dim importeGG As Decimal
    Dim importeBI As Decimal
    Dim importeBaja As Decimal
    Dim importeSuma As Decimal
    Dim importeDiferencia As Decimal
    Dim importeIC As Decimal
    Dim importeContrata As Decimal
    Dim importeRetencion As Decimal
    Dim importeHDO As Decimal
    Dim importeHDEO As Decimal
    Dim importeIH As Decimal
    Dim importeHonorarios As Decimal
    Dim importeNP1 As Decimal
    Dim importeNP2 As Decimal
    Dim importeND1 As Decimal
    Dim importeND2 As Decimal
    Dim importeNPE As Decimal
    Dim importeNDE As Decimal
    Dim importeNPC As Decimal
    Dim importeNDC As Decimal

    Dim importeTotal As Decimal
    Dim isOpening As Boolean = True
    ''' <summary>
    ''' These arrays have no size yet, so they are Nothing and must be assigned before any element
    ''' is read.
    ''' </summary>
    Dim importe_capitulos() As Decimal
    Dim importe_uc_capitulos() As Decimal
    Private importeEjecucionTotal As Decimal
    Private importeEjecucionTotalUC As Decimal
    Private importeEjecucionCapitulos As Decimal
    Private importeEjecucionCapitulosUC As Decimal
    Private importeEjecucionSeleccion As Decimal
    Private importeEjecucionSeleccionUC As Decimal

    ''' <summary>
    ''' Controls are created before the MDI parent is assigned, so the parent is set before the
    ''' window handle exists.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing, so it is checked first. It is disposed only on an explicit
        ' Dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
