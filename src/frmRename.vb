' Renames the open budget file from a small dialog. Loading it disables the rest of the
' environment and fills the box with the current title, and closing it re-enables everything.
' Accept validates the name, adds the edition's extension, backs up and saves the budget, closes
' the grid, checks for a lock file, then renames the file and its attachments folder before
' reopening the budget. The variable reabrir holds the path to reopen if an exception cuts the
' sequence short.
Option Strict On
Public Class frmRename

    Private Sub frmRename_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Pairs with DesactivarEntorno in the load handler, so every way of closing the dialog
        ' restores the environment.
        modTools.ActivarEntorno()
    End Sub

    Private Sub frmRename_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = frmMain
        modTools.DesactivarEntorno()
        Me.tbNombre.Text = pmt.titulo
        ' Puts the caret after the pre-filled title so typing appends to it.
        Me.tbNombre.SelectionStart = tbNombre.Text.Length

        Me.Show()

    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Dim reabrir As String = ""
        Try
            ' Characters not allowed in Windows file names; each one is tested separately against
            ' the entered name.
            Dim invalidos As String = "\/:*?""<>|"
            Dim extension As String
            Dim n As String = Me.tbNombre.Text
            If n = "" Then
                MessageBox.Show("Introduzca un nombre o pulse Cancelar")
                Exit Sub
            End If

            For i As Integer = 0 To invalidos.Length - 1
                If n.Contains(invalidos(i)) Then
                    Me.ttInfo.Show("Un archivo no puede contener ninguno de los siguientes caracteres:" + vbCrLf + _
                                   "                  \ / : * ? "" < > | ", _
                                   Me, 10, 10, 3500)
                    Exit Sub
                End If
            Next i

            If version_desarrolladores Then
                extension = ".tdb"
            Else
                extension = ".pm7"
            End If

            ' The check is case-insensitive. For example, "Obra" becomes "Obra.pm7" in the normal
            ' edition, while "OBRA.PM7" is left as it is.
            If Not n.ToLower.EndsWith(extension) Then n += extension
            If n = pmt.nombrePMT Then
                Exit Sub
            End If

            Dim nombreAbsolutoPMT As String = pmt.rutaDirectorio & "\" & n
            
            If ExisteArchivo(nombreAbsolutoPMT) Then
                MessageBox.Show("El archivo elegido ya existe. Seleccione otro nombre.", _
                                "NORNEDOR", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim pmtVersionAntigua As String = pmt.rutaOriginal

            ' Backs up the old file and saves through the menu before closing the grid, so the
            ' file renamed on disk holds the current data.
            BackupArchivo(pmt.titulo, pmtVersionAntigua, False, True)


            frmMain.mnuFileSave.PerformClick()


            ' The grid is closed before the lock-file check so the budget file can be released.
            ' Load disabled it, and Mono ignores Close on a disabled form. Answered Cancel, it stays open.
            modTools.ActivarGrids()
            frmGrid1.Close()
            ' From here on, a failure in the catch reopens the old budget, because the grid is
            ' already closed.
            reabrir = pmtVersionAntigua
            If isOpen("frmGrid1") Then Exit Sub

            ' Swaps the last four characters for ".ldb". For example, "C:\p\Obra.pm7" becomes
            ' "C:\p\Obra.ldb". If that file exists, the budget is still held, so the application
            ' relaunches with /a and closes the main form.
            Dim pmtLDB As String = pmtVersionAntigua.Substring(0, pmtVersionAntigua.Length - 4) + ".ldb"

            If ExisteArchivo(pmtLDB) Then
                MessageBox.Show("El presupuesto no ha podido ser renombrado." & _
                                vbCrLf & "Vuelva a intentarlo tras abrirlo de nuevo.", _
                                "NORNEDOR", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                Shell(Application.ExecutablePath + " /a")
                frmMain.Close()
                Exit Sub
            End If

            If Not RenombrarArchivo(pmtVersionAntigua, n) Then
                ' The dialog is closed before reopening, because reopening the budget goes through
                ' the main window.
                Me.Close()
                MessageBox.Show("No es posible renombrar el presupuesto con el " & _
                                "nombre introducido.", _
                                "Error al renombrar el presupuesto", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                modKernel.AbrirPresupuesto(pmtVersionAntigua)
                Exit Sub
            End If

            ' Once the file is renamed, any later failure must reopen it under the new path.
            reabrir = nombreAbsolutoPMT
            Dim ac As String = pmt.rutaAdjuntos
            If ExisteCarpeta(ac) Then
                ' Drops the four-character extension, so "Nuevo.pm7" gives the folder name
                ' "Nuevo".
                Dim nAdjuntos As String = n.Substring(0, n.Length - 4)
                RenombrarCarpeta(ac, nAdjuntos)
            End If

            ' Cleared so that an exception while opening the renamed budget does not trigger a
            ' second reopen in the catch.
            reabrir = ""
            Me.Close()
            modKernel.AbrirPresupuesto(nombreAbsolutoPMT)

        Catch ex As Exception
            Me.Close()
            AddLog("frmRename.btAceptar_Click: " & ex.Message)
            MessageBox.Show("No es posible renombrar el presupuesto.", _
                            "Error al renombrar el presupuesto", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            If reabrir <> "" Then modKernel.AbrirPresupuesto(reabrir)

        End Try
    End Sub

    Private Sub tbNombre_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNombre.KeyUp
        ' Enter works as Accept only when the box is not empty.
        If e.KeyCode = Keys.Enter And Me.tbNombre.Text <> "" Then Me.btAceptar.PerformClick()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub
End Class
