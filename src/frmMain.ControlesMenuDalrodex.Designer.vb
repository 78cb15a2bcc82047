Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents mnuToolsDeleteCant As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToolsBar2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuToolsCambiarBasePrecios As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToolsImportarBaseBC3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToolsBar3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuToolsNextCert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditBar4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDALRODEX_VerPartidas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDALRODEX_ProbarPresupuesto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase3Editar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase3EnviarSeleccion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase3EnviarTodo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase3Visualizar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase3Configurar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents lblPorcentaje As System.Windows.Forms.Label
    Public WithEvents mnuHelpRecover As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents mnuDALRODEX_RecuperarImportancia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDALRODEX_CrearIndices As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ExportarListados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_IndiceCTE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_IndicePliego As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_IndiceProyecto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_IndiceNormativa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_IndiceInformes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_IndicePymes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ListadoCTE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ListadoPliego As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ListadoProyecto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ListadoNormativa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ListadoInformes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_ListadoPymes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_TomoI_Descompuestos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_TomoI_Auxiliares As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_TomoII_Unitarios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_TomoII_Auxiliares As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_TomoII_Descompuestos As System.Windows.Forms.ToolStripMenuItem
End Class
