' Lets the user pick a letter option for each of fourteen values stored under the "NORNEDOR"
' application, "Settings" section, through the VB GetSetting/SaveSetting registry functions.
' Loading the form disables frmConfigGral and checks, in each group of radio buttons, the one
' whose letter matches the stored value. Accepting writes the letter of every checked button back
' to its key, calls ColocarGrids and closes. Closing, by either button or the window's own close
' box, goes through FormClosed, which enables frmConfigGral again.
Option Strict On
Option Explicit On

Public Class frmConfigVisual

    ''' <summary>
    ''' Both btCerrar and btAceptar end in Me.Close, and the close box raises this event too, so
    ''' frmConfigGral is enabled again however the form is left. This undoes the disabling done in
    ''' Load.
    ''' </summary>
    Private Sub frmConfigVisual_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        frmConfigGral.Enabled = True
    End Sub

    ''' <summary>
    ''' Each key is read with a fallback letter that GetSetting returns when the key was never
    ''' saved. The parsed letter then sets every button of its group, one comparison per button.
    ''' </summary>
    Private Sub frmConfigVisual_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Tipo As String

        ' The calling form stays visible but inactive while this one is open, so it behaves as a
        ' modal dialog even if shown modelessly.
        frmConfigGral.Enabled = False

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_12", "A")
        ' Parsed as rb12a.Checked = (Tipo = "A"). The second "=" is a string comparison yielding a
        ' Boolean. For a stored "B" this gives False here and True on the next line. A stored
        ' letter outside the group's range leaves every button in that group unchecked.
        rb12a.Checked = Tipo = "A"
        rb12b.Checked = Tipo = "B"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1M", "A")
        rb1Ma.Checked = Tipo = "A"
        rb1Mb.Checked = Tipo = "B"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1C", "A")
        rb1Ca.Checked = Tipo = "A"
        rb1Cb.Checked = Tipo = "B"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1B", "A")
        rb1Ba.Checked = Tipo = "A"
        rb1Bb.Checked = Tipo = "B"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1S", "A")
        rb1Sa.Checked = Tipo = "A"
        rb1Sb.Checked = Tipo = "B"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1M2", "A")
        rb1M2a.Checked = Tipo = "A"
        rb1M2b.Checked = Tipo = "B"
        rb1M2c.Checked = Tipo = "C"
        rb1M2d.Checked = Tipo = "D"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1MC", "A")
        rb1MCa.Checked = Tipo = "A"
        rb1MCb.Checked = Tipo = "B"
        rb1MCc.Checked = Tipo = "C"
        rb1MCd.Checked = Tipo = "D"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1C2", "A")
        rb12Ca.Checked = Tipo = "A"
        rb12Cb.Checked = Tipo = "B"
        rb12Cc.Checked = Tipo = "C"
        rb12Cd.Checked = Tipo = "D"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1B2", "A")
        rb12Ba.Checked = Tipo = "A"
        rb12Bb.Checked = Tipo = "B"
        rb12Bc.Checked = Tipo = "C"
        rb12Bd.Checked = Tipo = "D"

        ' This key alone falls back to "C", so on a first run with nothing stored, rb12MCc is
        ' checked rather than the first button.
        Tipo = GetSetting("NORNEDOR", "Settings", "conf_12MC", "C")
        rb12MCa.Checked = Tipo = "A"
        rb12MCb.Checked = Tipo = "B"
        rb12MCc.Checked = Tipo = "C"
        rb12MCd.Checked = Tipo = "D"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_12MB", "A")
        rb12MBa.Checked = Tipo = "A"
        rb12MBb.Checked = Tipo = "B"
        rb12MBc.Checked = Tipo = "C"
        rb12MBd.Checked = Tipo = "D"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_12CB", "A")
        rb12CBa.Checked = Tipo = "A"
        rb12CBb.Checked = Tipo = "B"
        rb12CBc.Checked = Tipo = "C"
        rb12CBd.Checked = Tipo = "D"

        Tipo = GetSetting("NORNEDOR", "Settings", "conf_1MCB", "A")
        rb1MCBa.Checked = Tipo = "A"
        rb1MCBb.Checked = Tipo = "B"
        rb1MCBc.Checked = Tipo = "C"
        rb1MCBd.Checked = Tipo = "D"

        ' This group has only three buttons. A stored "D", or any other letter, leaves none of
        ' them checked.
        Tipo = GetSetting("NORNEDOR", "Settings", "conf_12MCB", "A")
        rb12MCBa.Checked = Tipo = "A"
        rb12MCBb.Checked = Tipo = "B"
        rb12MCBc.Checked = Tipo = "C"
    End Sub

    ''' <summary>
    ''' Closes without writing any setting. Choices made since Load are discarded, and the next Load
    ''' shows the stored values again.
    ''' </summary>
    Private Sub btCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCerrar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each button gets its own If rather than ElseIf, and a key is written only when one of its
    ''' buttons is checked. If a group was loaded with no button checked and the user leaves it that
    ''' way, its key keeps whatever value it already had.
    ''' </summary>
    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click

        If rb12a.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12", "A")
        End If
        If rb12b.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12", "B")
        End If

        If rb1Ma.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1M", "A")
        End If
        If rb1Mb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1M", "B")
        End If

        If rb1Ca.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1C", "A")
        End If
        If rb1Cb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1C", "B")
        End If

        If rb1Ba.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1B", "A")
        End If
        If rb1Bb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1B", "B")
        End If

        If rb1Sa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1S", "A")
        End If
        If rb1Sb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1S", "B")
        End If

        ' Four-button groups such as this one map a, b, c, d to the letters "A" through "D", the
        ' same mapping Load uses in reverse.
        If rb1M2a.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1M2", "A")
        End If
        If rb1M2b.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1M2", "B")
        End If
        If rb1M2c.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1M2", "C")
        End If
        If rb1M2d.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1M2", "D")
        End If

        If rb1MCa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MC", "A")
        End If
        If rb1MCb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MC", "B")
        End If
        If rb1MCc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MC", "C")
        End If
        If rb1MCd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MC", "D")
        End If

        If rb12Ca.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1C2", "A")
        End If
        If rb12Cb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1C2", "B")
        End If
        If rb12Cc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1C2", "C")
        End If
        If rb12Cd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1C2", "D")
        End If

        If rb12Ba.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1B2", "A")
        End If
        If rb12Bb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1B2", "B")
        End If
        If rb12Bc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1B2", "C")
        End If
        If rb12Bd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1B2", "D")
        End If

        If rb12MCa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MC", "A")
        End If
        If rb12MCb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MC", "B")
        End If
        If rb12MCc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MC", "C")
        End If
        If rb12MCd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MC", "D")
        End If

        If rb12MBa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MB", "A")
        End If
        If rb12MBb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MB", "B")
        End If
        If rb12MBc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MB", "C")
        End If
        If rb12MBd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MB", "D")
        End If

        If rb12CBa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12CB", "A")
        End If
        If rb12CBb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12CB", "B")
        End If
        If rb12CBc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12CB", "C")
        End If
        If rb12CBd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12CB", "D")
        End If

        If rb1MCBa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MCB", "A")
        End If
        If rb1MCBb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MCB", "B")
        End If
        If rb1MCBc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MCB", "C")
        End If
        If rb1MCBd.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_1MCB", "D")
        End If

        ' This group has no "D" button, so this handler never writes "D" to conf_12MCB.
        If rb12MCBa.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MCB", "A")
        End If
        If rb12MCBb.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MCB", "B")
        End If
        If rb12MCBc.Checked Then
            SaveSetting("NORNEDOR", "Settings", "conf_12MCB", "C")
        End If

        ' Runs only on this accept path and only after all fourteen keys have been written.
        ' Cancelling never reaches it.
        ColocarGrids()
        ' Closing here raises FormClosed, which enables frmConfigGral again.
        Me.Close()
    End Sub
End Class
