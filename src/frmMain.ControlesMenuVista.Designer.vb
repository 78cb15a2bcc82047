Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuEditGoToHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsBusqueda As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbBuscar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuFileRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ttInfo As System.Windows.Forms.ToolTip
    Friend WithEvents panelInfo As System.Windows.Forms.Panel
    Friend WithEvents btCerrarInfo As System.Windows.Forms.Button
    Friend WithEvents tbInfo As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents timerInfo As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpBuyNORNEDOR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsDeleteDPs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSpecial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbMensajes As System.Windows.Forms.ToolStripButton
    Friend WithEvents btConceptos As System.Windows.Forms.Button
    Friend WithEvents mnuEditNextCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditMoveTo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbOnline As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOffline As System.Windows.Forms.ToolStripButton
    Friend WithEvents bgwLibrerias As System.ComponentModel.BackgroundWorker
    Friend WithEvents mnuDALRODEX_OperacionesEspeciales As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_GeneracionWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDALRODEX_webCapitulos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_webPartidas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_webConceptos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDALRODEX_webDescomposiciones As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsl0 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btCerrar As System.Windows.Forms.Button
    Friend WithEvents panelCerrar As System.Windows.Forms.Panel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuDALRODEX_DirectorioEmpresas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fbdDestino As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuBase3EnviarAA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBase2EnviarAA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBaseEnviarAA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFlechas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSubir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewBajar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewAnterior As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSiguiente As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewMostrar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewRejillaM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewRejillaC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewRejilla2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewBar0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewColsTipo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewArchivosAdjuntos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFilasVacias As System.Windows.Forms.ToolStripMenuItem

End Class
