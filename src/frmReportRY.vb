' Options form for listing 18, which summarises every project file in a folder. On load it
' restores earlier choices from the NORNEDOR settings and scans the folder's .pm7 files to see
' whether they all share the same percentage values. If they differ, cbPCH is unchecked and
' disabled, and hovering PictureBox2 shows a tooltip explaining why. Continuar checks that the
' folder exists, saves every choice, sums the chosen kind of total over the folder's files, then
' loads the listing and closes both this form and frmReportRM.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Linq
Imports CrystalDecisions.Shared
Imports System.IO

Public Class frmReportRY
    ''' <summary>
    ''' Each pair holds one percentage key: the plain field keeps the reference value from the first
    ''' scanned file, and the p-suffixed field holds the current file's value. The keys are GG, BI,
    ''' IVA (ic), BAJA, HP, HDO, HDEO and IH. The plain fields stay filled after the scan and are
    ''' what GuardarOpciones saves.
    ''' </summary>
    Dim gg As String = ""
    Dim ggp As String = ""
    Dim bi As String = ""
    Dim bip As String = ""
    Dim ic As String = ""
    Dim icp As String = ""
    Dim baja As String = ""
    Dim bajap As String = ""
    Dim hp As String = ""
    Dim hpp As String = ""
    Dim hdo As String = ""
    Dim hdop As String = ""
    Dim hdeo As String = ""
    Dim hdeop As String = ""
    Dim ih As String = ""
    Dim ihp As String = ""

    ''' <summary>
    ''' Runs however this form closes, whether by Cancelar, Continuar or a failed load, so
    ''' frmReportRM is always re-enabled.
    ''' </summary>
    Private Sub frmReportRY_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        frmReportRM.Enabled = True
    End Sub

    Private Sub frmReportRY_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while its controls are filled and is shown only at the end of
            ' a successful load; on an exception it is closed instead.
            Me.Visible = False
            UpdateDataSetPMT()
            numero_listado = 18
            cbOrden.Items.Add("A-Z")
            cbOrden.Items.Add("Por fecha")
            cbOrden.Items.Add("Por importe")
            cbOrden.Items.Add("Por tamaño")

            tbFecha.Text = GetSetting("NORNEDOR", "Variables", "fecha18", CStr(Now.Day) & " de " & _
                            StrConv(MonthName(Now.Month()), VbStrConv.ProperCase) & " de " & CStr(Now.Year))
            tbPag.Text = GetSetting("NORNEDOR", "Variables", "pagina18", "1")
            Dim dir As String = pmt.rutaDirectorio
            tbDirectorioOrigen.Text = dir
            ' When the files disagree, cbPCH is unchecked and locked, so the stored con_pch18 flag
            ' is not applied further down.
            Dim dif As Boolean = BuscarDiferenciasPorcentajes(dir)
            If dif = True Then
                cbPCH.Checked = False
                cbPCH.Enabled = False
            End If

            cbCapitulos.Checked = If(GetSetting("NORNEDOR", "Variables", "con_capitulos18", "SI") = "SI", True, False)

            ' The logo option is available only when imgLogoAll is "SI" and an imagenLogo path is
            ' stored. It is checked only if it is available and con_logo18 is "SI".
            cbLogotipo.Enabled = If(GetSetting("NORNEDOR", "Variables", "imgLogoAll", "NO") = "SI", If(GetSetting("NORNEDOR", "Variables", "imagenLogo", "") <> "", True, False), False)
            cbLogotipo.Checked = If(cbLogotipo.Enabled = True, If(GetSetting("NORNEDOR", "Variables", "con_logo18", "SI") = "SI", True, False), False)

            cbPorcentajes.Checked = If(GetSetting("NORNEDOR", "Variables", "con_porcentajes18", "SI") = "SI", True, False)
            If cbPCH.Enabled = True Then cbPCH.Checked = If(GetSetting("NORNEDOR", "Variables", "con_pch18", "SI") = "SI", True, False)

            tbTitulo.Text = pmt.GetOtrosDatos("titulo_proyecto", "")
            Me.Show()
        Catch ex As Exception
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) ' Mono can't close an MDI child inside its Load
            AddLog("frmReportRM.Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens each top-level .pm7 file and compares its eight percentage values with those of the
    ''' first file. It returns True and stops at the first mismatch. An empty folder or a single
    ''' file returns False.
    ''' </summary>
    Private Function BuscarDiferenciasPorcentajes(ByVal directorio As String) As Boolean
        Dim difPorc As Boolean = False
        For Each file As String In My.Computer.FileSystem.GetFiles(directorio, FileIO.SearchOption.SearchTopLevelOnly)
            If file.EndsWith(".pm7") And Not file.Contains("~") Then
                ' This local pmt hides the form-level pmt. The Finally below closes it even when
                ' Exit For leaves the loop early.
                Dim pmt As New clsPMTv8(file, file)
                Try
                ggp = pmt.GetOtrosDatos("GG", "0")
                ' An empty value counts as "0", so a blank and a zero match. The comparison is
                ' textual, so "5" and "5.0" count as different.
                If ggp = "" Then ggp = "0"
                ' The reference fields start as "", so the first file seeds them. For example, GG
                ' values "13", "13", "15" across three files make the third file return True.
                If gg = "" Then
                    gg = ggp
                ElseIf gg <> ggp Then
                    difPorc = True
                    Exit For
                End If

                bip = pmt.GetOtrosDatos("BI", "0")
                If bip = "" Then bip = "0"
                If bi = "" Then
                    bi = bip
                ElseIf bi <> bip Then
                    difPorc = True
                    Exit For
                End If

                icp = pmt.GetOtrosDatos("IVA", "0")
                If icp = "" Then icp = "0"
                If ic = "" Then
                    ic = icp
                ElseIf ic <> icp Then
                    difPorc = True
                    Exit For
                End If

                bajap = pmt.GetOtrosDatos("BAJA", "0")
                If bajap = "" Then bajap = "0"
                If baja = "" Then
                    baja = bajap
                ElseIf baja <> bajap Then
                    difPorc = True
                    Exit For
                End If

                hpp = pmt.GetOtrosDatos("HP", "0")
                If hpp = "" Then hpp = "0"
                If hp = "" Then
                    hp = hpp
                ElseIf hp <> hpp Then
                    difPorc = True
                    Exit For
                End If

                hdop = pmt.GetOtrosDatos("HDO", "0")
                If hdop = "" Then hdop = "0"
                If hdo = "" Then
                    hdo = hdop
                ElseIf hdo <> hdop Then
                    difPorc = True
                    Exit For
                End If

                hdeop = pmt.GetOtrosDatos("HDEO", "0")
                If hdeop = "" Then hdeop = "0"
                If hdeo = "" Then
                    hdeo = hdeop
                ElseIf hdeo <> hdeop Then
                    difPorc = True
                    Exit For
                End If

                ihp = pmt.GetOtrosDatos("IH", "0")
                If ihp = "" Then ihp = "0"
                If ih = "" Then
                    ih = ihp
                ElseIf ih <> ihp Then
                    difPorc = True
                    Exit For
                End If
                Finally
                    pmt.Cerrar()
                End Try
            End If
        Next
        Return difPorc
    End Function


    Private Sub btDirOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDirOrigen.Click
        With frmMain.fbdDestino
            .Description = "Seleccionar directorio por defecto"
            .SelectedPath = tbDirectorioOrigen.Text
            ' Cancel leaves the text unchanged and an empty selection exits. Otherwise a backslash
            ' is appended to the chosen path.
            If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            ElseIf .SelectedPath = "" Then
                Exit Sub
            Else
                tbDirectorioOrigen.Text = .SelectedPath & "\"
            End If
        End With
    End Sub

    Private Sub PictureBox2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseEnter
        Dim strStatus As String = "Si está opción está deshabilitada significa que los porcentajes asignados" _
                    + vbCrLf + "de contrata y honorarios no coinciden para todos los presupuestos."
        ' The tooltip is placed at offset 250,220 inside this form and hidden again on MouseLeave.
        ToolTip1.Show(strStatus, Me, 250, 220)
    End Sub

    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseLeave
        ToolTip1.Hide(Me)
    End Sub

    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click
        ' The folder is checked first because GuardarOpciones lists its files with GetFiles, which
        ' throws for a missing directory.
        If ExisteCarpeta(tbDirectorioOrigen.Text) = False Then
            MessageBox.Show("La carpeta introducida no existe", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' GuardarOpciones runs first, so tipo_listado and the stored settings are in place before
        ' the listing is loaded.
        GuardarOpciones()
        CargarListado_ResumenProyecto()
        frmReportRM.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' rbReal maps to "REAL" and rbTipo to "TIPO". Any other choice maps to "CERT".
    ''' </summary>
    Private Sub GuardarOpciones()
        'Seleccionamos el tipo de impote si es real, tipo o certificado
        If rbReal.Checked = True Then
            tipo_listado = "REAL"
        ElseIf rbTipo.Checked = True Then
            tipo_listado = "TIPO"
        Else
            tipo_listado = "CERT"
        End If

        SaveSetting("NORNEDOR", "Variables", "rutaDir18", tbDirectorioOrigen.Text)
        Dim total18 As Decimal = 0
        ' Adds the total that matches tipo_listado across every .pm7 file without "~" in the
        ' chosen folder. For example, real totals of 1200.50 and 300 store 1500.50.
        For Each file As String In My.Computer.FileSystem.GetFiles(tbDirectorioOrigen.Text, FileIO.SearchOption.SearchTopLevelOnly)
            If file.EndsWith(".pm7") And Not file.Contains("~") Then
                Dim pmt As New clsPMTv8(file, file)
                If tipo_listado = "REAL" Then
                    total18 = total18 + pmt.totalReal()
                ElseIf tipo_listado = "TIPO" Then
                    total18 = total18 + pmt.totalTipo()
                Else
                    total18 = total18 + pmt.totalCertificado()
                End If
                pmt.Cerrar()
            End If
        Next
        ' CStr formats the sum with the current culture.
        SaveSetting("NORNEDOR", "Variables", "total18", CStr(total18))

        If cbPorcentajes.Checked = True Then
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes18", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_porcentajes18", "NO")
        End If

        If cbCapitulos.Checked = True Then
            SaveSetting("NORNEDOR", "Variables", "con_capitulos18", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_capitulos18", "NO")
        End If

        SaveSetting("NORNEDOR", "Variables", "titulo18", tbTitulo.Text)
        ' Apostrophes in the date text are stored as periods.
        Dim fecha18 As String = tbFecha.Text.Replace("'", ".")
        SaveSetting("NORNEDOR", "Variables", "fecha18", fecha18)
        Dim pagina18 As String = tbPag.Text
        ' A page number rejected by esValidaPagina is stored as "1".
        If Not esValidaPagina(pagina18) Then pagina18 = "1"

        SaveSetting("NORNEDOR", "Variables", "pagina18", pagina18)
        ' The title is also written into the current project through the form-level pmt, which is
        ' where Load reads titulo_proyecto.
        pmt.UpdateOtrosDatos("titulo_proyecto", tbTitulo.Text)


        If cbLogotipo.Checked = True Then
            SaveSetting("NORNEDOR", "Variables", "con_logo18", "SI")
        Else
            SaveSetting("NORNEDOR", "Variables", "con_logo18", "NO")
        End If

        ' These are the reference values from the scan done in Load. Saving them is only possible
        ' when that scan found no mismatch, because otherwise cbPCH is disabled.
        If cbPCH.Checked = True Then
            SaveSetting("NORNEDOR", "Variables", "con_pch18", "SI")
            SaveSetting("NORNEDOR", "Variables", "gg18", gg)
            SaveSetting("NORNEDOR", "Variables", "bi18", bi)
            SaveSetting("NORNEDOR", "Variables", "baja18", baja)
            SaveSetting("NORNEDOR", "Variables", "ic18", ic)
            SaveSetting("NORNEDOR", "Variables", "hp18", hp)
            SaveSetting("NORNEDOR", "Variables", "hdo18", hdo)
            SaveSetting("NORNEDOR", "Variables", "hdeo18", hdeo)
            SaveSetting("NORNEDOR", "Variables", "ih18", ih)

        Else
            SaveSetting("NORNEDOR", "Variables", "con_pch18", "NO")
        End If
    End Sub

    Private Sub btMargenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMargenes.Click
        frmMargins.Show()
    End Sub

    ''' <summary>
    ''' Show returns at once, so the logo option is enabled and checked before anything is done in
    ''' frmLogo.
    ''' </summary>
    Private Sub btConfigurarLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarLogo.Click
        frmLogo.Show()
        cbLogotipo.Enabled = True
        cbLogotipo.Checked = True
    End Sub

End Class
