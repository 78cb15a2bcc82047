' Edits a fixed set of per-user registry values through one text box each, on an MDI child of
' frmMain. The values fall into P, M, C and D groups, each in two sets: plain names and names
' ending in 2. Loading reads every key into its box with a literal fallback. btRestaurar_Click
' writes the same literals into the boxes without saving, and btAceptar_Click saves all boxes,
' asks each open grid form to run ConfigurarAnchoColumnas, and closes. btCancelar_Click closes
' without saving, and every close passes through frmConfigCols_FormClosed; key names and default
' literals must stay aligned across the three lists.
Option Explicit On
Imports C1.Win.C1FlexGrid

Partial Public Class frmConfigCols
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each box edits one registry value whose key is "config_" followed by the part of the box
    ''' name after "tb", so tbPC edits config_PC. The value is kept as plain text and nothing on
    ''' this form checks that it is a number, so an empty or non-numeric entry is saved as typed.
    ''' </summary>
    Friend WithEvents tbPC As System.Windows.Forms.TextBox
    Friend WithEvents tbPCR As System.Windows.Forms.TextBox
    Friend WithEvents tbPR As System.Windows.Forms.TextBox
    Friend WithEvents tbPP As System.Windows.Forms.TextBox
    Friend WithEvents tbPD As System.Windows.Forms.TextBox
    Friend WithEvents tbPU As System.Windows.Forms.TextBox
    Friend WithEvents tbPIT As System.Windows.Forms.TextBox
    Friend WithEvents tbPCT As System.Windows.Forms.TextBox
    Friend WithEvents tbPIC As System.Windows.Forms.TextBox
    Friend WithEvents tbPCC As System.Windows.Forms.TextBox
    Friend WithEvents tbPIR As System.Windows.Forms.TextBox
    Friend WithEvents tbML As System.Windows.Forms.TextBox
    Friend WithEvents tbMU As System.Windows.Forms.TextBox
    Friend WithEvents tbMC As System.Windows.Forms.TextBox
    Friend WithEvents tbMT As System.Windows.Forms.TextBox
    Friend WithEvents tbMR As System.Windows.Forms.TextBox
    Friend WithEvents tbMA As System.Windows.Forms.TextBox
    Friend WithEvents tbCT As System.Windows.Forms.TextBox
    Friend WithEvents tbCR As System.Windows.Forms.TextBox
    Friend WithEvents tbCA As System.Windows.Forms.TextBox
    Friend WithEvents tbCL As System.Windows.Forms.TextBox
    Friend WithEvents tbCU As System.Windows.Forms.TextBox
    Friend WithEvents tbCC As System.Windows.Forms.TextBox
    Friend WithEvents tbDI As System.Windows.Forms.TextBox
    Friend WithEvents tbDP As System.Windows.Forms.TextBox
    Friend WithEvents tbDM As System.Windows.Forms.TextBox
    Friend WithEvents tbDD As System.Windows.Forms.TextBox
    Friend WithEvents tbDU As System.Windows.Forms.TextBox
    Friend WithEvents tbDC As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Boxes ending in 2 mirror the unsuffixed ones on separate keys ending in 2 and have their own
    ''' defaults. For example config_PD falls back to 218 but config_PD2 to 130, so the two sets
    ''' must not be merged or copied across.
    ''' </summary>
    Friend WithEvents tbML2 As System.Windows.Forms.TextBox
    Friend WithEvents tbMU2 As System.Windows.Forms.TextBox
    Friend WithEvents tbMC2 As System.Windows.Forms.TextBox
    Friend WithEvents tbMT2 As System.Windows.Forms.TextBox
    Friend WithEvents tbMR2 As System.Windows.Forms.TextBox
    Friend WithEvents tbMA2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCL2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCU2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCC2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCT2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCR2 As System.Windows.Forms.TextBox
    Friend WithEvents tbCA2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPIT2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPCT2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPIC2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPCC2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPIR2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPCR2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPR2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPP2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPD2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPU2 As System.Windows.Forms.TextBox
    Friend WithEvents tbPC2 As System.Windows.Forms.TextBox
    Friend WithEvents tbDI2 As System.Windows.Forms.TextBox
    Friend WithEvents tbDP2 As System.Windows.Forms.TextBox
    Friend WithEvents tbDM2 As System.Windows.Forms.TextBox
    Friend WithEvents tbDD2 As System.Windows.Forms.TextBox
    Friend WithEvents tbDU2 As System.Windows.Forms.TextBox
    Friend WithEvents tbDC2 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fills every box from the registry. A key that has never been saved, as on first run, yields
    ''' the literal given as the last argument, so the form opens with a value in each box.
    ''' </summary>
    Private Sub frmConfigCols_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning the default instance of frmMain as MdiParent makes this form a child window
        ' inside it. BringToFront then raises it above any other children already open.
        Me.MdiParent = frmMain
        Me.BringToFront()

        ' GetSetting and SaveSetting store values in the current user's registry under the
        ' application name and section given. Every key in this form uses "NORNEDOR" and
        ' "Settings", so the three handlers must keep those two names identical.
        tbPC.Text = GetSetting("NORNEDOR", "Settings", "config_PC", "76")
        tbPU.Text = GetSetting("NORNEDOR", "Settings", "config_PU", "30")
        tbPD.Text = GetSetting("NORNEDOR", "Settings", "config_PD", "218")
        tbPP.Text = GetSetting("NORNEDOR", "Settings", "config_PP", "70")
        tbPR.Text = GetSetting("NORNEDOR", "Settings", "config_PR", "40")
        tbPCR.Text = GetSetting("NORNEDOR", "Settings", "config_PCR", "65")
        tbPIR.Text = GetSetting("NORNEDOR", "Settings", "config_PIR", "110")
        tbPCC.Text = GetSetting("NORNEDOR", "Settings", "config_PCC", "70")
        tbPIC.Text = GetSetting("NORNEDOR", "Settings", "config_PIC", "90")
        tbPCT.Text = GetSetting("NORNEDOR", "Settings", "config_PCT", "65")
        tbPIT.Text = GetSetting("NORNEDOR", "Settings", "config_PIT", "110")

        ' The second-set fallbacks here must equal the literals written in btRestaurar_Click. If
        ' one list is edited alone, a first run and a restore would show different values.
        tbPC2.Text = GetSetting("NORNEDOR", "Settings", "config_PC2", "76")
        tbPU2.Text = GetSetting("NORNEDOR", "Settings", "config_PU2", "30")
        tbPD2.Text = GetSetting("NORNEDOR", "Settings", "config_PD2", "130")
        tbPP2.Text = GetSetting("NORNEDOR", "Settings", "config_PP2", "55")
        tbPR2.Text = GetSetting("NORNEDOR", "Settings", "config_PR2", "40")
        tbPCR2.Text = GetSetting("NORNEDOR", "Settings", "config_PCR2", "60")
        tbPIR2.Text = GetSetting("NORNEDOR", "Settings", "config_PIR2", "90")
        tbPCC2.Text = GetSetting("NORNEDOR", "Settings", "config_PCC2", "70")
        tbPIC2.Text = GetSetting("NORNEDOR", "Settings", "config_PIC2", "90")
        tbPCT2.Text = GetSetting("NORNEDOR", "Settings", "config_PCT2", "65")
        tbPIT2.Text = GetSetting("NORNEDOR", "Settings", "config_PIT2", "90")

        ' The M and C groups use identical defaults in both sets (300, 55, 80, 80, 80, 90 and 154,
        ' 35, 50, 50, 50, 82) but are separate keys, so editing one group in the registry leaves
        ' the other untouched.
        tbMC.Text = GetSetting("NORNEDOR", "Settings", "config_MC", "300")
        tbMU.Text = GetSetting("NORNEDOR", "Settings", "config_MU", "55")
        tbML.Text = GetSetting("NORNEDOR", "Settings", "config_ML", "80")
        tbMA.Text = GetSetting("NORNEDOR", "Settings", "config_MA", "80")
        tbMR.Text = GetSetting("NORNEDOR", "Settings", "config_MR", "80")
        tbMT.Text = GetSetting("NORNEDOR", "Settings", "config_MT", "90")

        tbMC2.Text = GetSetting("NORNEDOR", "Settings", "config_MC2", "154")
        tbMU2.Text = GetSetting("NORNEDOR", "Settings", "config_MU2", "35")
        tbML2.Text = GetSetting("NORNEDOR", "Settings", "config_ML2", "50")
        tbMA2.Text = GetSetting("NORNEDOR", "Settings", "config_MA2", "50")
        tbMR2.Text = GetSetting("NORNEDOR", "Settings", "config_MR2", "50")
        tbMT2.Text = GetSetting("NORNEDOR", "Settings", "config_MT2", "82")

        tbCC.Text = GetSetting("NORNEDOR", "Settings", "config_CC", "300")
        tbCU.Text = GetSetting("NORNEDOR", "Settings", "config_CU", "55")
        tbCL.Text = GetSetting("NORNEDOR", "Settings", "config_CL", "80")
        tbCA.Text = GetSetting("NORNEDOR", "Settings", "config_CA", "80")
        tbCR.Text = GetSetting("NORNEDOR", "Settings", "config_CR", "80")
        tbCT.Text = GetSetting("NORNEDOR", "Settings", "config_CT", "90")

        tbCC2.Text = GetSetting("NORNEDOR", "Settings", "config_CC2", "154")
        tbCU2.Text = GetSetting("NORNEDOR", "Settings", "config_CU2", "35")
        tbCL2.Text = GetSetting("NORNEDOR", "Settings", "config_CL2", "50")
        tbCA2.Text = GetSetting("NORNEDOR", "Settings", "config_CA2", "50")
        tbCR2.Text = GetSetting("NORNEDOR", "Settings", "config_CR2", "50")
        tbCT2.Text = GetSetting("NORNEDOR", "Settings", "config_CT2", "82")

        ' The D group has six keys per set against eleven in the P group; its largest fallback,
        ' DD, is 300 in the first set and 150 in the second.
        tbDC.Text = GetSetting("NORNEDOR", "Settings", "config_DC", "76")
        tbDU.Text = GetSetting("NORNEDOR", "Settings", "config_DU", "30")
        tbDD.Text = GetSetting("NORNEDOR", "Settings", "config_DD", "300")
        tbDM.Text = GetSetting("NORNEDOR", "Settings", "config_DM", "65")
        tbDP.Text = GetSetting("NORNEDOR", "Settings", "config_DP", "70")
        tbDI.Text = GetSetting("NORNEDOR", "Settings", "config_DI", "70")

        tbDC2.Text = GetSetting("NORNEDOR", "Settings", "config_DC2", "76")
        tbDU2.Text = GetSetting("NORNEDOR", "Settings", "config_DU2", "30")
        tbDD2.Text = GetSetting("NORNEDOR", "Settings", "config_DD2", "150")
        tbDM2.Text = GetSetting("NORNEDOR", "Settings", "config_DM2", "56")
        tbDP2.Text = GetSetting("NORNEDOR", "Settings", "config_DP2", "60")
        tbDI2.Text = GetSetting("NORNEDOR", "Settings", "config_DI2", "50")
    End Sub

    ''' <summary>
    ''' Puts the built-in defaults back into the boxes only; the registry is not touched. The
    ''' restore therefore takes effect only if Aceptar is pressed afterwards, and Cancelar after a
    ''' restore keeps the previously saved values.
    ''' </summary>
    Private Sub btRestaurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRestaurar.Click
        ' These literals repeat the fallback values in frmConfigCols_Load one for one. Together
        ' the two lists are the only definition of the defaults, so they must change together.
        tbPC.Text = "76"
        tbPU.Text = "30"
        tbPD.Text = "218"
        tbPP.Text = "70"
        tbPR.Text = "40"
        tbPCR.Text = "65"
        tbPIR.Text = "110"
        tbPCC.Text = "70"
        tbPIC.Text = "90"
        tbPCT.Text = "65"
        tbPIT.Text = "110"

        tbPC2.Text = "76"
        tbPU2.Text = "30"
        tbPD2.Text = "130"
        tbPP2.Text = "55"
        tbPR2.Text = "40"
        tbPCR2.Text = "60"
        tbPIR2.Text = "90"
        tbPCC2.Text = "70"
        tbPIC2.Text = "90"
        tbPCT2.Text = "65"
        tbPIT2.Text = "90"

        tbMC.Text = "300"
        tbMU.Text = "55"
        tbML.Text = "80"
        tbMA.Text = "80"
        tbMR.Text = "80"
        tbMT.Text = "90"

        tbMC2.Text = "154"
        tbMU2.Text = "35"
        tbML2.Text = "50"
        tbMA2.Text = "50"
        tbMR2.Text = "50"
        tbMT2.Text = "82"

        tbCC.Text = "300"
        tbCU.Text = "55"
        tbCL.Text = "80"
        tbCA.Text = "80"
        tbCR.Text = "80"
        tbCT.Text = "90"

        tbCC2.Text = "154"
        tbCU2.Text = "35"
        tbCL2.Text = "50"
        tbCA2.Text = "50"
        tbCR2.Text = "50"
        tbCT2.Text = "82"

        tbDC.Text = "76"
        tbDU.Text = "30"
        tbDD.Text = "300"
        tbDM.Text = "65"
        tbDP.Text = "70"
        tbDI.Text = "70"

        tbDC2.Text = "76"
        tbDU2.Text = "30"
        tbDD2.Text = "150"
        tbDM2.Text = "56"
        tbDP2.Text = "60"
        tbDI2.Text = "50"
    End Sub

    ''' <summary>
    ''' Writes every box back to its key, then has open grid forms reapply their settings, then
    ''' closes. All SaveSetting calls come before any ConfigurarAnchoColumnas call, so a grid that
    ''' reads these keys sees the new text.
    ''' </summary>
    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        ' Key names here must match those read in frmConfigCols_Load character for character. A
        ' typo would save under a new key while Load keeps reading the old one, showing its
        ' fallback or an old value.
        SaveSetting("NORNEDOR", "Settings", "config_PC", tbPC.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PU", tbPU.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PD", tbPD.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PP", tbPP.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PR", tbPR.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PCR", tbPCR.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PIR", tbPIR.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PCC", tbPCC.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PIC", tbPIC.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PCT", tbPCT.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PIT", tbPIT.Text)

        SaveSetting("NORNEDOR", "Settings", "config_PC2", tbPC2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PU2", tbPU2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PD2", tbPD2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PP2", tbPP2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PR2", tbPR2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PCR2", tbPCR2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PIR2", tbPIR2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PCC2", tbPCC2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PIC2", tbPIC2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PCT2", tbPCT2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_PIT2", tbPIT2.Text)

        SaveSetting("NORNEDOR", "Settings", "config_MC", tbMC.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MU", tbMU.Text)
        SaveSetting("NORNEDOR", "Settings", "config_ML", tbML.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MA", tbMA.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MR", tbMR.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MT", tbMT.Text)

        SaveSetting("NORNEDOR", "Settings", "config_MC2", tbMC2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MU2", tbMU2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_ML2", tbML2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MA2", tbMA2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MR2", tbMR2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_MT2", tbMT2.Text)

        SaveSetting("NORNEDOR", "Settings", "config_CC", tbCC.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CU", tbCU.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CL", tbCL.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CA", tbCA.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CR", tbCR.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CT", tbCT.Text)

        SaveSetting("NORNEDOR", "Settings", "config_CC2", tbCC2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CU2", tbCU2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CL2", tbCL2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CA2", tbCA2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CR2", tbCR2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_CT2", tbCT2.Text)

        SaveSetting("NORNEDOR", "Settings", "config_DC", tbDC.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DU", tbDU.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DD", tbDD.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DM", tbDM.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DP", tbDP.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DI", tbDI.Text)

        SaveSetting("NORNEDOR", "Settings", "config_DC2", tbDC2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DU2", tbDU2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DD2", tbDD2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DM2", tbDM2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DP2", tbDP2.Text)
        SaveSetting("NORNEDOR", "Settings", "config_DI2", tbDI2.Text)

        ' This block runs only when frmGrid1 is open. Inside it, each other grid form is checked
        ' by name with isOpen before its ConfigurarAnchoColumnas is called, because touching a VB
        ' default form instance that is not open would create that form.
        Dim open As Boolean = isOpen("frmGrid1")
        If open Then
            frmGrid1.ConfigurarAnchoColumnas()
            open = isOpen("frmGrid2")
            If open Then
                frmGrid2.ConfigurarAnchoColumnas()
            End If

            open = isOpen("frmGridM")
            If open Then
                frmGridM.ConfigurarAnchoColumnas()
            End If

            open = isOpen("frmGridC")
            If open Then
                frmGridC.ConfigurarAnchoColumnas()
            End If
        End If

        ' Each grid form is checked here on its own, so frmGrid2, frmGridM and frmGridC are
        ' refreshed even when frmGrid1 is closed.
        open = isOpen("frmGrid1")
        If open Then
            frmGrid1.ConfigurarAnchoColumnas()
        End If

        open = isOpen("frmGrid2")
        If open Then
            frmGrid2.ConfigurarAnchoColumnas()
        End If

        open = isOpen("frmGridM")
        If open Then
            frmGridM.ConfigurarAnchoColumnas()
        End If

        open = isOpen("frmGridC")
        If open Then
            frmGridC.ConfigurarAnchoColumnas()
        End If

        ' Closing raises FormClosed, so frmConfigCols_FormClosed runs after the save and refresh
        ' steps above have finished.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing anything. Edits and any restore made in the boxes are lost, and the
    ''' registry keeps its earlier values.
    ''' </summary>
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        ' Goes through the same FormClosed handler as Aceptar, so frmConfigGral is handled the
        ' same way whichever button ends the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The general configuration hides itself while this form is open: it is shown again here, and
    ''' its own close turns the environment back on.
    ''' </summary>
    Private Sub frmConfigCols_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' AndAlso reads Visible only when isOpen reports frmConfigGral open, so its default
        ' instance is never created just to be tested. Show runs only when that form exists but is
        ' hidden. This handler runs for Aceptar, Cancelar and the window's own close button alike.
        If isOpen("frmConfigGral") AndAlso Not frmConfigGral.Visible Then frmConfigGral.Show()
    End Sub
End Class
