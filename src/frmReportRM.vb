' Holds the state of a report form: designer controls, decimal percentage fields, amount fields,
' four footer strings and per-chapter amount arrays. Dispose releases the designer components
' before the base form, and the constructor builds the controls before setting MdiParent.
Imports C1.Win.C1FlexGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReportRM
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer created no components, so the check avoids a
        ' null call; it runs only for an explicit Dispose, not a finalizer pass.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on every path so the base form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lbNPE As System.Windows.Forms.Label
    Friend WithEvents tbImporteNPE As System.Windows.Forms.TextBox
    Friend WithEvents cbImagenProyecto As System.Windows.Forms.CheckBox
    Friend WithEvents pbImagenProyecto As System.Windows.Forms.PictureBox
    Friend WithEvents btElegirImagen As System.Windows.Forms.Button
    Friend WithEvents btConfigurarLogo As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ''' <summary>
    ''' Each of these percentage fields starts at zero until code assigns it.
    ''' </summary>
    Private gg As Decimal = 0
    Private bi As Decimal = 0
    Private ic As Decimal = 0
    Private baja As Decimal = 0
    Private hp As Decimal = 0
    Private hdo As Decimal = 0
    Private hdeo As Decimal = 0
    Private ih As Decimal = 0

    ''' <summary>
    ''' The integer literal 0 is implicitly converted, so each of these strings starts as the text
    ''' "0".
    ''' </summary>
    Private np1 As String = 0
    Private np2 As String = 0
    Private nd1 As String = 0
    Private nd2 As String = 0

    ''' <summary>
    ''' Class-level Dim fields are private, and each Decimal defaults to zero.
    ''' </summary>
    Dim importeEjecucion As Decimal
    Dim importeGG As Decimal
    Dim importeBI As Decimal
    Dim importeSuma As Decimal
    Dim importeBaja As Decimal
    Dim importeDiferencia As Decimal
    Dim importeIC As Decimal
    Dim importeContrata As Decimal
    Dim importeHP As Decimal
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
    Dim importeOtrosPorcentajes As Decimal
    Dim importeTotal As Decimal

    ''' <summary>
    ''' These four strings default to Nothing, not to an empty string.
    ''' </summary>
    Dim pieIzqTop, pieIzqBot, pieDerTop, pieDerBot As String

    Dim isOpening As Boolean = True

    ''' <summary>
    ''' Declared without bounds, so both arrays are Nothing until they are sized or assigned, and
    ''' indexing them earlier throws.
    ''' </summary>
    Dim importe_tipo_capitulos() As Decimal
    Dim importe_real_capitulos() As Decimal

    Dim importeEjecucionTotalReal As Decimal
    Dim importeEjecucionTotalTipo As Decimal
    Dim importeEjecucionCapitulosReal As Decimal
    Dim importeEjecucionCapitulosTipo As Decimal
    Dim importeEjecucionSeleccionReal As Decimal
    Dim importeEjecucionSeleccionTipo As Decimal

    Dim imagen As String

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

End Class
