' Declares the main form's menu entries for printed listings and other commands, a print toolbar
' button, two Windows Forms timers, and two flags that record whether the form is still opening or
' is closing. The Imports line lets code in this class use threading types without the
' System.Threading prefix.
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields let Handles clauses wire event handlers, and assigning a new control to
    ''' one of these fields detaches handlers from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents mnuDALRODEX_GenerarAA As ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_DescargarAA As ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly, but a long-running handler stalls the form.
    ''' </summary>
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents mnuImprimir As ToolStripMenuItem
    Friend WithEvents mnuListadoMDMC As ToolStripMenuItem
    Friend WithEvents mnuListadoRM As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents mnuListadoCDCC As ToolStripMenuItem
    Friend WithEvents mnuListadoRC As ToolStripMenuItem
    Friend WithEvents mnuListadoUC As ToolStripMenuItem
    Friend WithEvents mnuListadoFC As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents mnuListadoPC As ToolStripMenuItem
    Friend WithEvents mnuListadoRP As ToolStripMenuItem
    Friend WithEvents mnuListadoCPCT As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents mnuListadoDU As ToolStripMenuItem
    Friend WithEvents mnuListadoDA As ToolStripMenuItem
    Friend WithEvents mnuListadoDD As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents mnuListadoPT As ToolStripMenuItem
    Friend WithEvents mnuListadoLO As ToolStripMenuItem
    Friend WithEvents mnuListadoLI As ToolStripMenuItem
    Friend WithEvents mnuListadoIP As ToolStripMenuItem
    Friend WithEvents mnuListadoAP As ToolStripMenuItem
    Friend WithEvents tsbImprimir As ToolStripButton
    Friend WithEvents mnuListadoCO As ToolStripMenuItem
    Friend WithEvents mnuListadoCT As ToolStripMenuItem
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents mnuListadoNTCI As ToolStripMenuItem
    Friend WithEvents mnuListadoLC As ToolStripMenuItem

    ''' <summary>
    ''' Private, so only code in frmMain's partial parts can read or set isOpening. It starts True, until the end of Load.
    ''' </summary>
    Private isOpening As Boolean = True
    ''' <summary>
    ''' Unlike isOpening, this flag is Public, so any code holding the form can set it; it starts
    ''' False, the Boolean default.
    ''' </summary>
    Public isClosing As Boolean

End Class
