' Two public routines switch the main window's menu items, toolbar buttons and close panel between
' a state where this grid's document can be worked on and one where nothing is open.
' ActivarMenusBotones enables the commands, sets the view check marks from this form's column
' flags and from values read through pmt, and lets a user setting decide whether the save item
' shows. DesactivarMenusBotones turns the same commands off, clears the go-to history dropdown and
' hides the online/offline buttons. Both write straight to controls on frmMain, so they must run
' on the UI thread. Extra items depend on the version_desarrolladores and version_super_usuario
' flags.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

#Region "Helper methods"

    ''' <summary>
    ''' Enables the commands that need an open grid. Undo, redo and the save toolbar button are left
    ''' disabled by this routine whatever their earlier state.
    ''' </summary>
    Public Sub ActivarMenusBotones()
        frmMain.mnuFileClose.Enabled = True
        frmMain.mnuFileRename.Enabled = True
        frmMain.mnuFileSave.Enabled = True
        ' The save item is visible only when the stored guardarLive setting under NORNEDOR/CfgUser
        ' reads "NO". If the key is missing, the default "SI" hides the item, although it is still
        ' enabled on the line above.
        frmMain.mnuFileSave.Visible = GetSetting("NORNEDOR", "CfgUser", "guardarLive", "SI") = "NO"
        frmMain.mnuFileSaveAs.Enabled = True

        frmMain.mnuFileGenerarBC3.Enabled = True

        frmMain.mnuFileGenerarADs.Enabled = True
        frmMain.mnuFileConfigPresupuesto.Enabled = True

        frmMain.mnuFilePrint.Enabled = True

        frmMain.mnuEditUndo.Enabled = False
        frmMain.mnuEditRedo.Enabled = False
        frmMain.mnuEditInsert.Enabled = True
        frmMain.mnuEditCopyUp.Enabled = True
        frmMain.mnuEditCut.Enabled = True
        frmMain.mnuEditCopy.Enabled = True
        frmMain.mnuEditPaste.Enabled = True
        frmMain.mnuEditSpecialPaste.Enabled = True
        frmMain.mnuEditMoveTo.Enabled = True
        frmMain.mnuEditDelete.Enabled = True
        frmMain.mnuEditSelectAll.Enabled = True
        frmMain.mnuEditSearch.Enabled = True
        frmMain.mnuEditReplace.Enabled = True
        frmMain.mnuEditGoTo.Enabled = True

        frmMain.mnuImprimir.Enabled = True
        frmMain.mnuViewSubir.Enabled = True
        frmMain.mnuViewBajar.Enabled = True
        frmMain.mnuViewAnterior.Enabled = True
        frmMain.mnuViewSiguiente.Enabled = True
        frmMain.mnuViewTL.Enabled = True
        frmMain.mnuViewNotes.Enabled = True
        frmMain.mnuViewPlanTiempos.Enabled = True

        frmMain.mnuViewColsTipo.Enabled = True
        ' Each check mark copies the matching con_columnas_* flag of this form, so calling the
        ' routine again after a flag changes brings the menu back in line.
        frmMain.mnuViewColsTipo.Checked = con_columnas_tipo
        frmMain.mnuViewColsReal.Enabled = True
        frmMain.mnuViewColsReal.Checked = con_columnas_real
        frmMain.mnuViewColsCert.Enabled = True
        frmMain.mnuViewColsCert.Checked = con_columnas_cert
        frmMain.mnuViewColsTA.Enabled = True
        frmMain.mnuViewColsTA.Checked = con_columnas_ta


        frmMain.mnuViewArchivosAdjuntos.Enabled = True
        ' Checked only when pmt returns exactly "SI" for showAA. An absent value falls back to
        ' "NO" and leaves it unchecked.
        frmMain.mnuViewArchivosAdjuntos.Checked = pmt.GetOtrosDatos("showAA", "NO") = "SI"


        frmMain.mnuViewRejillaM.Enabled = True
        frmMain.mnuViewRejilla2.Enabled = True
        frmMain.mnuViewRejillaC.Enabled = True
        frmMain.mnuViewFilasVacias.Enabled = True
        frmMain.mnuViewSpecial.Enabled = True

        ' Both items show only when pmt holds a non-empty opciones_auto value. The lookup is
        ' repeated for each item.
        frmMain.mnuViewBar2.Visible = pmt.GetOtrosDatos("opciones_auto", "") <> ""
        frmMain.mnuViewOpcionesAuto.Visible = pmt.GetOtrosDatos("opciones_auto", "") <> ""

        frmMain.mnuToolsAjustarPresupuesto.Enabled = True
        frmMain.mnuToolsAplicarBF.Enabled = True
        frmMain.mnuToolsMultiplicarFactor.Enabled = True
        frmMain.mnuToolsTransform.Enabled = True
        frmMain.mnuToolsDeleteCant.Enabled = True
        frmMain.mnuToolsDeleteDPs.Enabled = True
        frmMain.mnuToolsDeletePrecios.Enabled = True
        frmMain.mnuToolsNextCert.Enabled = True
        frmMain.mnuBaseEnviarSeleccion.Enabled = True
        frmMain.mnuBaseEnviarTodo.Enabled = True
        frmMain.mnuBaseEnviarAA.Enabled = True
        frmMain.mnuBase2EnviarSeleccion.Enabled = True
        frmMain.mnuBase2EnviarTodo.Enabled = True
        frmMain.mnuBase2EnviarAA.Enabled = True
        frmMain.mnuBase3EnviarSeleccion.Enabled = True
        frmMain.mnuBase3EnviarTodo.Enabled = True
        frmMain.mnuBase3EnviarAA.Enabled = True

        frmMain.mnuHelpRecover.Enabled = True

        ' Developer-only items. When the flag is off these keep whatever Enabled state they
        ' already had.
        If version_desarrolladores Then
            frmMain.mnuDALRODEX_VerPartidas.Enabled = True
            frmMain.mnuDALRODEX_ProbarPresupuesto.Enabled = True
        End If
        ' For super users the integrity check is enabled only when pmt is not a price base. The
        ' developer block further down enables it again with no such test. For example, a super
        ' user who is not a developer, working on a price base, leaves the item in its earlier
        ' state.
        If version_super_usuario Then
            If Not (pmt.esBasePrecios) Then frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.Enabled = True
            frmMain.mnuDALRODEX_CrearIndices.Enabled = True
            frmMain.mnuDALRODEX_ExportarListados.Enabled = True

            ' mnuOpcionesRejillaSpecialPaste and mnuOpcionesRejillaImportancia belong to this
            ' form, not frmMain. DesactivarMenusBotones never hides them, so once shown they stay
            ' visible.
            mnuOpcionesRejillaSpecialPaste.Visible = True

        End If
        If version_desarrolladores Then
            frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.Enabled = True
        End If

        If version_super_usuario Then
            mnuOpcionesRejillaImportancia.Visible = True
        End If

        frmMain.tsbImprimir.Enabled = True
        frmMain.tsbCortar.Enabled = True
        frmMain.tsbCopiar.Enabled = True
        frmMain.tsbPegar.Enabled = True
        ' The save toolbar button starts disabled even though the save menu item is enabled above.
        frmMain.tsbGuardar.Enabled = False
        frmMain.tsbDeshacer.Enabled = False
        frmMain.tsbRehacer.Enabled = False
        frmMain.tsbSubir.Enabled = True
        frmMain.tsbBajar.Enabled = True
        frmMain.tsbAnterior.Enabled = True
        frmMain.tsbSiguiente.Enabled = True
        frmMain.tsbInsertarFila.Enabled = True
        frmMain.tsbVerPlanTiempos.Enabled = True
        frmMain.btShowHideAdds.Enabled = True

        frmMain.tsBusqueda.Enabled = True
        frmMain.tbBusqueda.Enabled = True
        frmMain.tsbBuscar.Enabled = True

        ' Showing panelCerrar is reversed as the last step of DesactivarMenusBotones.
        frmMain.panelCerrar.Visible = True
    End Sub

    ''' <summary>
    ''' Mirrors ActivarMenusBotones, disabling the same menu and toolbar commands. View check marks
    ''' keep their values, and only Enabled is changed.
    ''' </summary>
    Public Sub DesactivarMenusBotones()
        frmMain.mnuFileRename.Enabled = False
        frmMain.mnuFileClose.Enabled = False
        frmMain.mnuFileSave.Enabled = False
        frmMain.mnuFileSaveAs.Enabled = False
        frmMain.mnuFileGenerarBC3.Enabled = False
        frmMain.mnuFileGenerarADs.Enabled = False
        frmMain.mnuFileConfigPresupuesto.Enabled = False

        frmMain.mnuFilePrint.Enabled = False

        frmMain.mnuEditUndo.Enabled = False
        frmMain.mnuEditRedo.Enabled = False
        frmMain.mnuEditInsert.Enabled = False
        frmMain.mnuEditCopyUp.Enabled = False
        frmMain.mnuEditCut.Enabled = False
        frmMain.mnuEditCopy.Enabled = False
        frmMain.mnuEditPaste.Enabled = False
        frmMain.mnuEditSpecialPaste.Enabled = False
        frmMain.mnuEditMoveTo.Enabled = False
        frmMain.mnuEditDelete.Enabled = False
        frmMain.mnuEditSelectAll.Enabled = False
        frmMain.mnuEditSearch.Enabled = False
        frmMain.mnuEditReplace.Enabled = False
        frmMain.mnuEditGoTo.Enabled = False

        frmMain.mnuImprimir.Enabled = False
        frmMain.mnuViewSubir.Enabled = False
        frmMain.mnuViewBajar.Enabled = False
        frmMain.mnuViewAnterior.Enabled = False
        frmMain.mnuViewSiguiente.Enabled = False
        frmMain.mnuViewTL.Enabled = False
        frmMain.mnuViewNotes.Enabled = False
        frmMain.mnuViewPlanTiempos.Enabled = False
        ' These two are hidden unconditionally, while activation shows them only when
        ' opciones_auto is set.
        frmMain.mnuViewOpcionesAuto.Visible = False
        frmMain.mnuViewBar2.Visible = False

        frmMain.mnuViewColsTipo.Enabled = False
        frmMain.mnuViewColsReal.Enabled = False
        frmMain.mnuViewColsCert.Enabled = False
        frmMain.mnuViewColsTA.Enabled = False
        frmMain.mnuViewArchivosAdjuntos.Enabled = False
        frmMain.mnuViewRejillaM.Enabled = False
        frmMain.mnuViewRejilla2.Enabled = False
        frmMain.mnuViewRejillaC.Enabled = False
        frmMain.mnuViewFilasVacias.Enabled = False
        frmMain.mnuViewSpecial.Enabled = False

        frmMain.mnuToolsAjustarPresupuesto.Enabled = False
        frmMain.mnuToolsAplicarBF.Enabled = False
        frmMain.mnuToolsMultiplicarFactor.Enabled = False
        frmMain.mnuToolsTransform.Enabled = False
        frmMain.mnuToolsDeleteCant.Enabled = False
        frmMain.mnuToolsDeleteDPs.Enabled = False
        frmMain.mnuToolsDeletePrecios.Enabled = False
        frmMain.mnuToolsNextCert.Enabled = False
        frmMain.mnuBaseEnviarSeleccion.Enabled = False
        frmMain.mnuBaseEnviarTodo.Enabled = False
        frmMain.mnuBaseEnviarAA.Enabled = False
        frmMain.mnuBase2EnviarSeleccion.Enabled = False
        frmMain.mnuBase2EnviarTodo.Enabled = False
        frmMain.mnuBase2EnviarAA.Enabled = False
        frmMain.mnuBase3EnviarSeleccion.Enabled = False
        frmMain.mnuBase3EnviarTodo.Enabled = False
        frmMain.mnuBase3EnviarAA.Enabled = False

        frmMain.mnuHelpRecover.Enabled = False

        ' The DALRODEX items are disabled here only when version_super_usuario or
        ' version_desarrolladores is set.
        If version_super_usuario Or version_desarrolladores Then
            frmMain.mnuDALRODEX_ComprobarIntegridadPresupuesto.Enabled = False
            frmMain.mnuDALRODEX_VerPartidas.Enabled = False
            frmMain.mnuDALRODEX_ProbarPresupuesto.Enabled = False
            frmMain.mnuDALRODEX_CrearIndices.Enabled = False
            frmMain.mnuDALRODEX_ExportarListados.Enabled = False
        End If

        ' ActivarMenusBotones never sets these two, so hiding them here is not undone when a grid
        ' is activated again.
        frmMain.tsbOnline.Visible = False
        frmMain.tsbOffline.Visible = False

        frmMain.tsbImprimir.Enabled = False
        frmMain.tsbCortar.Enabled = False
        frmMain.tsbCopiar.Enabled = False
        frmMain.tsbPegar.Enabled = False
        frmMain.tsbGuardar.Enabled = False
        frmMain.tsbDeshacer.Enabled = False
        frmMain.tsbRehacer.Enabled = False
        frmMain.tsbSubir.Enabled = False
        frmMain.tsbBajar.Enabled = False
        frmMain.tsbAnterior.Enabled = False
        frmMain.tsbSiguiente.Enabled = False
        frmMain.tsbInsertarFila.Enabled = False
        frmMain.tsbVerPlanTiempos.Enabled = False
        frmMain.btShowHideAdds.Enabled = False

        ' The history entries are removed rather than disabled, and ActivarMenusBotones does not
        ' refill the list.
        frmMain.mnuEditGoToHistory.DropDownItems.Clear()

        frmMain.tsBusqueda.Enabled = False
        frmMain.tbBusqueda.Enabled = False
        frmMain.tsbBuscar.Enabled = False

        ' Hiding the close panel last matches the order of ActivarMenusBotones, where showing it
        ' is also the final step.
        frmMain.panelCerrar.Visible = False
    End Sub

#End Region

End Class
