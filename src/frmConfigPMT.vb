' Declares the controls and form-level state of a Windows Forms configuration dialog, as one part
' of the partial class frmConfigPMT. Construction calls InitializeComponent and then attaches the
' form as an MDI child of frmMain. Dispose releases the designer component container before
' handing off to the base Form.
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConfigPMT
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class bind to these controls'
    ''' events, and Friend makes the controls reachable from the rest of the assembly.
    ''' </summary>
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents tpAjuste As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents cbUtilizarMaterialesAuxiliares As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents tbMargenError As System.Windows.Forms.TextBox
    Friend WithEvents tbNumeroVueltas As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents rbElMejor As System.Windows.Forms.RadioButton
    Friend WithEvents rbPorExceso As System.Windows.Forms.RadioButton
    Friend WithEvents rbPorDefecto As System.Windows.Forms.RadioButton
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents tpCtrlCols As System.Windows.Forms.TabPage
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents GroupBox32 As System.Windows.Forms.GroupBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents tbCC4 As System.Windows.Forms.TextBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents tbCC3 As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents tbCC2 As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents tbCC1 As System.Windows.Forms.TextBox
    Friend WithEvents cbCC4 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCC3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCC2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCC1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox33 As System.Windows.Forms.GroupBox
    Friend WithEvents tbLeyendaCC As System.Windows.Forms.TextBox
    Friend WithEvents btEliminarDatosControl As System.Windows.Forms.Button

    ''' <summary>
    ''' encontradoCI has no initializer, so it starts False, and codigoCI_anterior starts Nothing
    ''' until some other member assigns them; guardar is set to False explicitly on each new
    ''' instance.
    ''' </summary>
    Dim encontradoCI As Boolean
    Dim codigoCI_anterior As String
    Dim guardar As Boolean = False

    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup runs only when disposing is True, not on a finalizer-driven call, and
        ' components is checked because it can be Nothing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether or not disposing is True, so the Form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
