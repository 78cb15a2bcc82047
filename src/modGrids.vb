Module modGrids
    ''' <summary>
    ''' Sizes and places every open panel inside frmMain. It first works out the usable area w × h.
    ''' It then reserves a strip on the right for frmAA if that is switched on, counts the open
    ''' panels and applies the layout saved for that combination. Panels are one pixel short of
    ''' their share and the next one starts one pixel later, which leaves a 1-pixel seam between
    ''' neighbours. Each run recomputes everything from frmMain's current size, so it can be called
    ''' again after any resize or when a panel opens or closes.
    ''' </summary>
    Public Sub ColocarGrids()
        Dim w, h As Integer

        ' On this path the area is limited both by the screen's working area and by frmMain's own
        ' size, and the smaller wins. Example: a working area 1920 wide gives 1916 and frmMain
        ' 1400 wide gives 1380, so w = 1380.
        If windows_vista Then
            w = Screen.GetWorkingArea(frmMain).Width - 4
            If frmMain.Width - 20 < w Then
                w = frmMain.Width - 20
            End If

            ' Two more pixels of height are held back when windows8 is set.
            If windows8 Then
                h = Screen.GetWorkingArea(frmMain).Height - 112
            Else
                h = Screen.GetWorkingArea(frmMain).Height - 110
            End If

            ' Same clamp for the height: frmMain's height minus 126 can only lower h, never raise
            ' it above the working-area figure.
            If frmMain.Height - 126 < h Then
                h = frmMain.Height - 126
            End If

        Else
            ' Without windows_vista the screen is not consulted, and w and h come only from
            ' frmMain's own size.
            w = frmMain.Width - 12
            h = frmMain.Height - 122
        End If

        ' The side panel is handled only while frmGrid1 is open. Otherwise frmAA is left as it is
        ' and w keeps the full width.
        If isOpen("frmGrid1") Then
            ' 220 pixels are taken off the width of every layout for frmAA. frmAA's own Width is
            ' not set here, so it keeps whatever width it already has. Example: w = 1380 becomes
            ' 1160 and frmAA starts at x = 1161.
            If pmt.GetOtrosDatos("showAA", "NO") = "SI" Then
                w = w - 220
            End If

            If pmt.GetOtrosDatos("showAA", "NO") = "SI" Then
                ' Moved far off to the left before Visible is set, so it does not show for a
                ' moment at its old position before the Left below takes effect.
                frmAA.Left = -1000
                frmAA.Visible = True
                ' One pixel past the reduced w, the same 1-pixel seam used between panels.
                frmAA.Left = w + 1
                frmAA.Top = 0
                frmAA.Height = h
            Else
                frmAA.Visible = False
            End If

        End If

        ' Every open panel starts at Left = 0. The layouts below set Left only for panels they put
        ' on the right. This reset is what brings a panel back to the left edge when a
        ' side-by-side layout is replaced by a stacked one, so it has to stay before the layout
        ' code.
        If isOpen("frmGrid1") Then
            frmGrid1.Left = 0
        End If

        If isOpen("frmGrid2") Then
            frmGrid2.Left = 0
        End If

        If isOpen("frmGridM") Then
            frmGridM.Left = 0
        End If

        If isOpen("frmGridC") Then
            frmGridC.Left = 0
        End If

        If isOpen("frmViewBase") Then
            frmViewBase.Left = 0
        End If

        If isOpen("frmSearch") Then
            frmSearch.Left = 0
        End If


        ' frmAA is not counted. The layout is chosen first by how many of the six panels are open
        ' and then by which ones.
        Dim num As Integer = 0

        If isOpen("frmGrid1") Then num += 1
        If isOpen("frmGrid2") Then num += 1
        If isOpen("frmGridM") Then num += 1
        If isOpen("frmGridC") Then num += 1
        If isOpen("frmViewBase") Then num += 1
        If isOpen("frmSearch") Then num += 1

        ' Set to 35 on every call, whatever panels are open.
        frmMain.ssBarraEstado.Height = 35

        Dim config As String

        ' Nothing is laid out when no panel is open. The column refit at the end is also skipped,
        ' because it sits in the Else branch.
        If num = 0 Then

        ElseIf num = 1 Then
            If isOpen("frmGrid1") Then
                frmGrid1.Top = 0
                frmGrid1.Width = w
                frmGrid1.Height = h
                ' The refit for the single-grid case is done here because the refit block at the
                ' end runs only when two or more panels are open.
                frmGrid1.ConfigurarAnchoColumnas()
            Else

                If isOpen("frmViewBase") Then
                    frmViewBase.Top = 0
                    frmViewBase.Width = w
                    frmViewBase.Height = h
                End If

            End If

        Else
            ' Every multi-panel layout puts frmGrid1 in the top-left corner, so its Top is set
            ' once here and its Left comes from the reset above.
            frmGrid1.Top = 0

            ' With two panels frmGrid1 is taken to be one of them. The other is the first open one
            ' in the order frmGrid2, frmGridM, frmGridC, frmSearch, frmViewBase.
            If num = 2 Then

                If isOpen("frmGrid2") Then

                    ' Each combination has its own saved setting, named after the panels it holds
                    ' (here conf_12). A missing setting falls back to "A". A stored value other
                    ' than the letters tested matches no branch, and the panels then keep their
                    ' old sizes.
                    config = GetSetting("NORNEDOR", "Settings", "conf_12", "A")

                    If config = "A" Then
                        'Grid1 = mitad superior
                        'Grid2 = mitad inferior
                        frmGrid1.Width = w
                        ' Both halves are one pixel short and the lower one starts one pixel below
                        ' the upper. Example: h = 600 gives heights 299 and 299, with the lower
                        ' Top at 300 and its last row at 598. CInt rounds halves to even, so h =
                        ' 601 gives 300.5 → 300 and a height of 299.
                        frmGrid1.Height = CInt(h / 2) - 1

                        frmGrid2.Top = frmGrid1.Height + 1
                        frmGrid2.Width = w
                        frmGrid2.Height = CInt(h / 2) - 1

                    ElseIf config = "B" Then
                        'Grid1 = mitad izquierda
                        'Grid2 = mitad derecha
                        frmGrid1.Height = h
                        ' frmGrid2's Left is derived from frmGrid1.Width, so frmGrid1.Width must
                        ' be set first. Example: w = 1160 gives widths 579 and 579, with the right
                        ' panel at Left 580.
                        frmGrid1.Width = CInt(w / 2) - 1

                        frmGrid2.Top = 0
                        frmGrid2.Height = h
                        frmGrid2.Left = frmGrid1.Width + 1
                        frmGrid2.Width = CInt(w / 2) - 1

                    End If

                ElseIf isOpen("frmGridM") Then
                    config = GetSetting("NORNEDOR", "Settings", "conf_1M", "A")

                    If config = "A" Then
                        'Grid1 = mitad superior
                        'GridM = mitad inferior
                        frmGrid1.Width = w
                        frmGrid1.Height = CInt(h / 2) - 1

                        frmGridM.Top = frmGrid1.Height + 1
                        frmGridM.Width = w
                        frmGridM.Height = CInt(h / 2) - 1

                    ElseIf config = "B" Then
                        'Grid1 = mitad izquierda
                        'GridM = mitad derecha
                        frmGrid1.Height = h
                        frmGrid1.Width = CInt(w / 2) - 1

                        frmGridM.Top = 0
                        frmGridM.Height = h
                        frmGridM.Left = frmGrid1.Width + 1
                        frmGridM.Width = CInt(w / 2) - 1

                    End If

                ElseIf isOpen("frmGridC") Then
                    config = GetSetting("NORNEDOR", "Settings", "conf_1C", "A")

                    If config = "A" Then
                        'Grid1 = mitad superior
                        'GridC = mitad inferior
                        frmGrid1.Width = w
                        frmGrid1.Height = CInt(h / 2) - 1

                        frmGridC.Top = frmGrid1.Height + 1
                        frmGridC.Width = w
                        frmGridC.Height = CInt(h / 2) - 1

                    ElseIf config = "B" Then
                        'Grid1 = mitad izquierda
                        'GridC = mitad derecha
                        frmGrid1.Height = h
                        frmGrid1.Width = CInt(w / 2) - 1

                        frmGridC.Top = 0
                        frmGridC.Height = h
                        frmGridC.Left = frmGrid1.Width + 1
                        frmGridC.Width = CInt(w / 2) - 1

                    End If

                ElseIf isOpen("frmSearch") Then
                    config = GetSetting("NORNEDOR", "Settings", "conf_1S", "A")

                    If config = "A" Then
                        'Grid1 = mitad superior
                        'Search = mitad inferior
                        frmGrid1.Width = w
                        frmGrid1.Height = CInt(h / 2) - 1

                        frmSearch.Top = frmGrid1.Height + 1
                        frmSearch.Width = w
                        frmSearch.Height = CInt(h / 2) - 1

                    ElseIf config = "B" Then
                        'Grid1 = mitad izquierda
                        'Search = mitad derecha
                        frmGrid1.Height = h
                        frmGrid1.Width = CInt(w / 2) - 1

                        frmSearch.Top = 0
                        frmSearch.Height = h
                        frmSearch.Left = frmGrid1.Width + 1
                        frmSearch.Width = CInt(w / 2) - 1

                    End If

                ElseIf isOpen("frmViewBase") Then
                    ' This pair uses conf_1B, which is a different setting from the conf_1B2 read
                    ' in the three-panel cases.
                    config = GetSetting("NORNEDOR", "Settings", "conf_1B", "A") 'Vista base

                    If config = "A" Then
                        'Grid1 = mitad superior
                        'VistaBase = mitad inferior
                        frmGrid1.Width = w
                        frmGrid1.Height = CInt(h / 2) - 1

                        frmViewBase.Top = frmGrid1.Height + 1
                        frmViewBase.Width = w
                        frmViewBase.Height = CInt(h / 2) - 1

                    ElseIf config = "B" Then
                        'Grid1 = mitad izquierda
                        'VistaBase = mitad derecha
                        frmGrid1.Height = h
                        frmGrid1.Width = CInt(w / 2) - 1

                        frmViewBase.Top = 0
                        frmViewBase.Height = h
                        frmViewBase.Left = frmGrid1.Width + 1
                        frmViewBase.Width = CInt(w / 2) - 1

                    End If

                End If

            End If

            ' With three panels frmGrid1 is again taken to be open. If frmGrid2 is open, the third
            ' panel is the first open one of frmGridM, frmGridC, frmSearch, frmViewBase. Without
            ' frmGrid2, frmGridM is paired with frmGridC or frmViewBase, and then frmGridC with
            ' frmViewBase. A combination that fits none of these, such as frmGridM with frmSearch,
            ' leaves the sizes unchanged.
            If num = 3 Then

                If isOpen("frmGrid2") Then

                    If isOpen("frmGridM") Then
                        config = GetSetting("NORNEDOR", "Settings", "conf_1M2", "A")

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'GridM = 1/3 medio
                            'Grid2 = 1/3 inferior
                            frmGrid1.Width = w
                            ' Thirds. The bottom panel's Top is derived from frmGrid1.Height
                            ' rather than from the middle panel, which gives the same result
                            ' because all three heights are equal. Example: h = 600 gives heights
                            ' of 199 and Tops of 0, 200 and 400.
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            frmGridM.Width = w
                            frmGridM.Height = CInt(h / 3) - 1

                            frmGrid2.Top = 2 * frmGrid1.Height + 2
                            frmGrid2.Width = w
                            frmGrid2.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'GridM = 1/4 inferior izquierda
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            ' Bottom-left quarter. Its Left stays 0 from the reset, and frmGrid2
                            ' starts one pixel past its right edge.
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Left = frmGridM.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'GridM = 1/4 superior derecha
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridM.Top = 0
                            frmGridM.Left = frmGrid1.Width + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGridM.Height + 1
                            frmGrid2.Left = frmGrid1.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'Grid2 = 1/4 inferior izquierda
                            'GridM = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                            frmGridM.Top = 0
                            frmGridM.Left = frmGrid1.Width + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            ' h - 1 makes this column end on the same row as the stacked pair on
                            ' the left. For h = 600 the left pair covers rows 0 to 298 and 300 to
                            ' 598, and this panel, 599 high, also ends at row 598.
                            frmGridM.Height = h - 1

                        End If
                    ElseIf isOpen("frmGridC") Then
                        config = GetSetting("NORNEDOR", "Settings", "conf_1C2", "A")

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'GridC = 1/3 medio
                            'Grid2 = 1/3 inferior
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = w
                            frmGridC.Height = CInt(h / 3) - 1

                            frmGrid2.Top = 2 * frmGrid1.Height + 2
                            frmGrid2.Width = w
                            frmGrid2.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'GridC = 1/4 inferior izquierda
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Left = frmGridC.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'GridC = 1/4 superior derecha
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridC.Top = 0
                            frmGridC.Left = frmGrid1.Width + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGridC.Height + 1
                            frmGrid2.Left = frmGrid1.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'Grid2 = 1/4 inferior izquierda
                            'GridC = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                            frmGridC.Top = 0
                            frmGridC.Left = frmGrid1.Width + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = h - 1

                        End If
                    ElseIf isOpen("frmSearch") Then
                        config = GetSetting("NORNEDOR", "Settings", "conf_1S2", "A")

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'Search = 1/3 medio
                            'Grid2 = 1/3 inferior
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmSearch.Top = frmGrid1.Height + 1
                            frmSearch.Width = w
                            frmSearch.Height = CInt(h / 3) - 1

                            frmGrid2.Top = 2 * frmGrid1.Height + 2
                            frmGrid2.Width = w
                            frmGrid2.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'Search = 1/4 inferior izquierda
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmSearch.Top = frmGrid1.Height + 1
                            frmSearch.Width = CInt(w / 2) - 1
                            frmSearch.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Left = frmSearch.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'Search = 1/4 superior derecha
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmSearch.Top = 0
                            frmSearch.Left = frmGrid1.Width + 1
                            frmSearch.Width = CInt(w / 2) - 1
                            frmSearch.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmSearch.Height + 1
                            frmGrid2.Left = frmGrid1.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'Grid2 = 1/4 inferior izquierda
                            'Search = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                            frmSearch.Top = 0
                            frmSearch.Left = frmGrid1.Width + 1
                            frmSearch.Width = CInt(w / 2) - 1
                            frmSearch.Height = h - 1

                        End If
                    ElseIf isOpen("frmViewBase") Then
                        ' conf_1B2 is also read for frmGridM with frmViewBase and for frmGridC
                        ' with frmViewBase. One saved choice therefore sets the layout for all
                        ' three of these combinations.
                        config = GetSetting("NORNEDOR", "Settings", "conf_1B2", "A") 'Vista base

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'VistaBase = 1/3 medio
                            'Grid2 = 1/3 inferior
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmViewBase.Top = frmGrid1.Height + 1
                            frmViewBase.Width = w
                            frmViewBase.Height = CInt(h / 3) - 1

                            frmGrid2.Top = 2 * frmGrid1.Height + 2
                            frmGrid2.Width = w
                            frmGrid2.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'VistaBase = 1/4 inferior izquierda
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmViewBase.Top = frmGrid1.Height + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Left = frmViewBase.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'VistaBase = 1/4 superior derecha
                            'Grid2 = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmViewBase.Top = 0
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmViewBase.Height + 1
                            frmGrid2.Left = frmGrid1.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'Grid2 = 1/4 inferior izquierda
                            'VistaBase = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1

                            frmViewBase.Top = 0
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = h - 1

                        End If

                    End If

                ElseIf isOpen("frmGridM") Then

                    If isOpen("frmGridC") Then
                        config = GetSetting("NORNEDOR", "Settings", "conf_1MC", "A")

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'GridM = 1/3 medio
                            'GridC = 1/3 inferior
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            frmGridM.Width = w
                            frmGridM.Height = CInt(h / 3) - 1

                            frmGridC.Top = 2 * frmGrid1.Height + 2
                            frmGridC.Width = w
                            frmGridC.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'GridM = 1/4 inferior izquierda
                            'GridC = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Left = frmGridM.Width + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'GridM = 1/4 superior derecha
                            'GridC = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridM.Top = 0
                            frmGridM.Left = frmGrid1.Width + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmGridC.Top = frmGridM.Height + 1
                            frmGridC.Left = frmGrid1.Width + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'GridC = 1/4 inferior izquierda
                            'GridM = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmGridM.Top = 0
                            frmGridM.Left = frmGrid1.Width + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = h - 1

                        End If
                    ElseIf isOpen("frmViewBase") Then
                        ' Same conf_1B2 setting as the frmGrid2 and frmGridC cases with
                        ' frmViewBase.
                        config = GetSetting("NORNEDOR", "Settings", "conf_1B2", "A") 'Vista base

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'GridM = 1/3 medio
                            'VistaBase = 1/3 inferior
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            frmGridM.Width = w
                            frmGridM.Height = CInt(h / 3) - 1

                            frmViewBase.Top = 2 * frmGrid1.Height + 2
                            frmViewBase.Width = w
                            frmViewBase.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'GridM = 1/4 inferior izquierda
                            'VistaBase = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmViewBase.Top = frmGrid1.Height + 1
                            frmViewBase.Left = frmGridM.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'GridM = 1/4 superior derecha
                            'VistaBase = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridM.Top = 0
                            frmGridM.Left = frmGrid1.Width + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmViewBase.Top = frmGridM.Height + 1
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'GridM = 1/4 inferior izquierda
                            'VistaBase = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridM.Top = frmGrid1.Height + 1
                            frmGridM.Width = CInt(w / 2) - 1
                            frmGridM.Height = CInt(h / 2) - 1

                            frmViewBase.Top = 0
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = h - 1

                        End If

                    End If

                ElseIf isOpen("frmGridC") Then

                    If isOpen("frmViewBase") Then
                        config = GetSetting("NORNEDOR", "Settings", "conf_1B2", "A") 'Vista base

                        If config = "A" Then
                            'Grid1 = 1/3 superior
                            'GridC = 1/3 medio
                            'VistaBase = 1/3 inferior
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = w
                            frmGridC.Height = CInt(h / 3) - 1

                            frmViewBase.Top = 2 * frmGrid1.Height + 2
                            frmViewBase.Width = w
                            frmViewBase.Height = CInt(h / 3) - 1

                        ElseIf config = "B" Then
                            'Grid1 = 1/2 superior
                            'GridC = 1/4 inferior izquierda
                            'VistaBase = 1/4 inferior derecha
                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmViewBase.Top = frmGrid1.Height + 1
                            frmViewBase.Left = frmGridC.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                        ElseIf config = "C" Then
                            'Grid1 = 1/2 izquierda
                            'GridC = 1/4 superior derecha
                            'VistaBase = 1/4 inferior derecha
                            frmGrid1.Height = h
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridC.Top = 0
                            frmGridC.Left = frmGrid1.Width + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmViewBase.Top = frmGridC.Height + 1
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior izquierda
                            'GridC = 1/4 inferior izquierda
                            'VistaBase = 1/2 derecha
                            frmGrid1.Height = CInt(h / 2) - 1
                            frmGrid1.Width = CInt(w / 2) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmViewBase.Top = 0
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = h - 1

                        End If

                    End If

                End If

            End If

            ' With four panels frmGrid1 is taken to be open, and the branch depends on which of
            ' frmGrid2, frmGridM and frmGridC are open. The fourth panel placed is frmViewBase in
            ' every case except frmGrid2 + frmGridM + frmGridC. frmSearch is sized by none of
            ' these layouts.
            If num = 4 Then

                If isOpen("frmGrid2") Then

                    If isOpen("frmGridM") Then

                        If isOpen("frmGridC") Then
                            ' Unlike every other setting, this one defaults to "C", the four
                            ' full-width strips.
                            config = GetSetting("NORNEDOR", "Settings", "conf_12MC", "C")

                            If config = "A" Then
                                'Grid1 = 1/4 superior izquierda
                                'Grid2 = 1/4 superior derecha
                                'GridM = 1/4 inferior izquierda
                                'GridC = 1/4 inferior derecha
                                frmGrid1.Width = CInt(w / 2) - 1
                                ' All four quarters take their Left from frmGrid1.Width and their
                                ' Top from frmGrid1.Height, so frmGrid1 is sized first.
                                frmGrid1.Height = CInt(h / 2) - 1

                                frmGrid2.Top = 0
                                frmGrid2.Left = frmGrid1.Width + 1
                                frmGrid2.Width = CInt(w / 2) - 1
                                frmGrid2.Height = CInt(h / 2) - 1

                                frmGridM.Top = frmGrid1.Height + 1
                                frmGridM.Width = CInt(w / 2) - 1
                                frmGridM.Height = CInt(h / 2) - 1

                                frmGridC.Top = frmGrid1.Height + 1
                                frmGridC.Left = frmGrid1.Width + 1
                                frmGridC.Width = CInt(w / 2) - 1
                                frmGridC.Height = CInt(h / 2) - 1
                            ElseIf config = "B" Then
                                'Grid1 = 1/2 izquierda
                                'Grid2 = 1/3 superior derecha
                                'GridM = 1/3 medio derecha
                                'GridC = 1/3 inferior derecha
                                frmGrid1.Width = CInt(w / 2) - 1
                                frmGrid1.Height = h

                                frmGrid2.Top = 0
                                frmGrid2.Left = frmGrid1.Width + 1
                                frmGrid2.Width = CInt(w / 2) - 1
                                ' frmGrid1 fills the full height on the left, and the right column
                                ' is split into thirds from frmGrid2's height. For h = 600 the
                                ' thirds are 199 high with Tops of 0, 200 and 400.
                                frmGrid2.Height = CInt(h / 3) - 1

                                frmGridM.Top = frmGrid2.Height + 1
                                frmGridM.Left = frmGrid1.Width + 1
                                frmGridM.Width = CInt(w / 2) - 1
                                frmGridM.Height = CInt(h / 3) - 1

                                frmGridC.Top = 2 * frmGrid2.Height + 2
                                frmGridC.Left = frmGrid1.Width + 1
                                frmGridC.Width = CInt(w / 2) - 1
                                frmGridC.Height = CInt(h / 3) - 1
                            ElseIf config = "C" Then
                                'Grid1 = 1/4 superior
                                'GridM = 1/4 segunda
                                'GridC = 1/4 tercera
                                'Grid2 = 1/4 inferior

                                frmGrid1.Width = w
                                frmGrid1.Height = CInt(h / 4) - 1

                                frmGridM.Top = frmGrid1.Height + 1
                                frmGridM.Width = w
                                frmGridM.Height = CInt(h / 4) - 1

                                frmGridC.Top = 2 * frmGrid1.Height + 2
                                frmGridC.Width = w
                                frmGridC.Height = CInt(h / 4) - 1

                                ' Four strips, where strip k starts at k × (CInt(h / 4) - 1) + k.
                                ' Example: h = 600 gives a height of 149 and Tops of 0, 150, 300
                                ' and 450. Top to bottom the order is frmGrid1, frmGridM,
                                ' frmGridC, frmGrid2.
                                frmGrid2.Top = 3 * frmGrid1.Height + 3
                                frmGrid2.Width = w
                                frmGrid2.Height = CInt(h / 4) - 1
                            ElseIf config = "D" Then
                                'Grid1 = 1/4 superior
                                'Grid2 = 1/4 segunda
                                'GridM = 1/2 inferior izquierda
                                'GridC = 1/2 inferior derecha

                                frmGrid1.Width = w
                                frmGrid1.Height = CInt(h / 4) - 1

                                frmGrid2.Top = frmGrid1.Height + 1
                                frmGrid2.Width = w
                                frmGrid2.Height = CInt(h / 4) - 1

                                ' The lower half is split in two and starts under the two quarter
                                ' strips. For h = 600 it starts at Top 300 and is 299 high.
                                frmGridM.Top = 2 * frmGrid1.Height + 2
                                frmGridM.Width = CInt(w / 2) - 1
                                frmGridM.Height = CInt(h / 2) - 1

                                frmGridC.Top = 2 * frmGrid1.Height + 2
                                frmGridC.Left = frmGridM.Width + 1
                                frmGridC.Width = CInt(w / 2) - 1
                                frmGridC.Height = CInt(h / 2) - 1
                            End If
                        Else
                            ' Reached with frmGrid1, frmGrid2 and frmGridM open but not frmGridC.
                            ' The fourth panel laid out is frmViewBase.
                            config = GetSetting("NORNEDOR", "Settings", "conf_12MB", "A")

                            If config = "A" Then
                                'Grid1 = 1/4 superior izquierda
                                'Grid2 = 1/4 inferior derecha
                                'GridM = 1/4 inferior izquierda
                                'ViewBase = 1/4 superior derecha

                                frmGrid1.Width = CInt(w / 2) - 1
                                frmGrid1.Height = CInt(h / 2) - 1

                                frmViewBase.Top = 0
                                frmViewBase.Left = frmGrid1.Width + 1
                                frmViewBase.Width = CInt(w / 2) - 1
                                frmViewBase.Height = CInt(h / 2) - 1

                                frmGridM.Top = frmGrid1.Height + 1
                                frmGridM.Width = CInt(w / 2) - 1
                                frmGridM.Height = CInt(h / 2) - 1

                                frmGrid2.Top = frmGrid1.Height + 1
                                frmGrid2.Left = frmGrid1.Width + 1
                                frmGrid2.Width = CInt(w / 2) - 1
                                frmGrid2.Height = CInt(h / 2) - 1
                            ElseIf config = "B" Then
                                'Grid1 = 1/3 izquierda superior
                                'GridM = 1/3 izquierda medio
                                'Grid2 = 1/3 izquierda inferior
                                'ViewBase = 1/2 derecha
                                frmGrid1.Width = CInt(w / 2) - 1
                                frmGrid1.Height = CInt(h / 3) - 1

                                frmGridM.Top = frmGrid1.Height + 1
                                frmGridM.Width = CInt(w / 2) - 1
                                frmGridM.Height = CInt(h / 3) - 1

                                ' This Top is chained from frmGridM instead of multiplied. It
                                ' equals 2 × frmGrid1.Height + 2 because the heights match.
                                frmGrid2.Top = frmGridM.Top + frmGridM.Height + 1
                                frmGrid2.Width = CInt(w / 2) - 1
                                frmGrid2.Height = CInt(h / 3) - 1

                                frmViewBase.Top = 0
                                frmViewBase.Left = frmGrid1.Width + 1
                                frmViewBase.Width = CInt(w / 2) - 1
                                frmViewBase.Height = h
                            ElseIf config = "C" Then
                                'Grid1 = 1/4 superior
                                'GridM = 1/4 segunda
                                'Grid2 = 1/4 tercera
                                'ViewBase = 1/4 inferior

                                frmGrid1.Width = w
                                frmGrid1.Height = CInt(h / 4) - 1

                                frmGridM.Top = frmGrid1.Height + 1
                                frmGridM.Width = w
                                frmGridM.Height = CInt(h / 4) - 1

                                frmGrid2.Top = 2 * frmGrid1.Height + 2
                                frmGrid2.Width = w
                                frmGrid2.Height = CInt(h / 4) - 1

                                frmViewBase.Top = 3 * frmGrid1.Height + 3
                                frmViewBase.Width = w
                                frmViewBase.Height = CInt(h / 4) - 1
                            ElseIf config = "D" Then
                                'Grid1 = 1/4 superior
                                'Grid2 = 1/4 segunda
                                'GridM = 1/2 inferior izquierda
                                'ViewBase = 1/2 inferior derecha

                                frmGrid1.Width = w
                                frmGrid1.Height = CInt(h / 4) - 1

                                frmGrid2.Top = frmGrid1.Height + 1
                                frmGrid2.Width = w
                                frmGrid2.Height = CInt(h / 4) - 1

                                frmGridM.Top = 2 * frmGrid1.Height + 2
                                frmGridM.Width = CInt(w / 2) - 1
                                frmGridM.Height = CInt(h / 2) - 1

                                frmViewBase.Top = 2 * frmGrid1.Height + 2
                                frmViewBase.Left = frmGridM.Width + 1
                                frmViewBase.Width = CInt(w / 2) - 1
                                frmViewBase.Height = CInt(h / 2) - 1

                            End If
                        End If
                    Else
                        ' Reached with frmGrid2 open but not frmGridM. The other two are taken to
                        ' be frmGridC and frmViewBase.
                        config = GetSetting("NORNEDOR", "Settings", "conf_12CB", "A")

                        If config = "A" Then
                            'Grid1 = 1/4 superior izquierda
                            'Grid2 = 1/4 inferior derecha
                            'GridC = 1/4 inferior izquierda
                            'ViewBase = 1/4 superior derecha

                            frmGrid1.Width = CInt(w / 2) - 1
                            frmGrid1.Height = CInt(h / 2) - 1

                            frmViewBase.Top = 0
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Left = frmGrid1.Width + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 2) - 1
                        ElseIf config = "B" Then
                            'Grid1 = 1/3 izquierda superior
                            'GridC = 1/3 izquierda medio
                            'Grid2 = 1/3 izquierda inferior
                            'ViewBase = 1/2 derecha
                            frmGrid1.Width = CInt(w / 2) - 1
                            frmGrid1.Height = CInt(h / 3) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 3) - 1

                            frmGrid2.Top = frmGridC.Top + frmGridC.Height + 1
                            frmGrid2.Width = CInt(w / 2) - 1
                            frmGrid2.Height = CInt(h / 3) - 1

                            frmViewBase.Top = 0
                            frmViewBase.Left = frmGrid1.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = h
                        ElseIf config = "C" Then
                            'Grid1 = 1/4 superior
                            'GridC = 1/4 segunda
                            'Grid2 = 1/4 tercera
                            'ViewBase = 1/4 inferior

                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 4) - 1

                            frmGridC.Top = frmGrid1.Height + 1
                            frmGridC.Width = w
                            frmGridC.Height = CInt(h / 4) - 1

                            frmGrid2.Top = 2 * frmGrid1.Height + 2
                            frmGrid2.Width = w
                            frmGrid2.Height = CInt(h / 4) - 1

                            frmViewBase.Top = 3 * frmGrid1.Height + 3
                            frmViewBase.Width = w
                            frmViewBase.Height = CInt(h / 4) - 1
                        ElseIf config = "D" Then
                            'Grid1 = 1/4 superior
                            'Grid2 = 1/4 segunda
                            'GridC = 1/2 inferior izquierda
                            'ViewBase = 1/2 inferior derecha

                            frmGrid1.Width = w
                            frmGrid1.Height = CInt(h / 4) - 1

                            frmGrid2.Top = frmGrid1.Height + 1
                            frmGrid2.Width = w
                            frmGrid2.Height = CInt(h / 4) - 1

                            frmGridC.Top = 2 * frmGrid1.Height + 2
                            frmGridC.Width = CInt(w / 2) - 1
                            frmGridC.Height = CInt(h / 2) - 1

                            frmViewBase.Top = 2 * frmGrid1.Height + 2
                            frmViewBase.Left = frmGridC.Width + 1
                            frmViewBase.Width = CInt(w / 2) - 1
                            frmViewBase.Height = CInt(h / 2) - 1
                        End If
                    End If
                Else

                    ' Reached when frmGrid2 is closed. The other three are taken to be frmGridM,
                    ' frmGridC and frmViewBase.
                    config = GetSetting("NORNEDOR", "Settings", "conf_1MCB", "A")

                    If config = "A" Then
                        'Grid1 = 1/4 superior izquierda
                        'GridM = 1/4 inferior izquierda
                        'GridC = 1/4 inferior derecha
                        'ViewBase = 1/4 superior derecha

                        frmGrid1.Width = CInt(w / 2) - 1
                        frmGrid1.Height = CInt(h / 2) - 1

                        frmViewBase.Top = 0
                        frmViewBase.Left = frmGrid1.Width + 1
                        frmViewBase.Width = CInt(w / 2) - 1
                        frmViewBase.Height = CInt(h / 2) - 1

                        frmGridM.Top = frmGrid1.Height + 1
                        frmGridM.Width = CInt(w / 2) - 1
                        frmGridM.Height = CInt(h / 2) - 1

                        frmGridC.Top = frmGrid1.Height + 1
                        frmGridC.Left = frmGrid1.Width + 1
                        frmGridC.Width = CInt(w / 2) - 1
                        frmGridC.Height = CInt(h / 2) - 1
                    ElseIf config = "B" Then
                        'Grid1 = 1/3 izquierda superior
                        'GridM = 1/3 izquierda medio
                        'GridC = 1/3 izquierda inferior
                        'ViewBase = 1/2 derecha
                        frmGrid1.Width = CInt(w / 2) - 1
                        frmGrid1.Height = CInt(h / 3) - 1

                        frmGridM.Top = frmGrid1.Height + 1
                        frmGridM.Width = CInt(w / 2) - 1
                        frmGridM.Height = CInt(h / 3) - 1

                        frmGridC.Top = 2 * frmGrid1.Height + 2
                        frmGridC.Width = CInt(w / 2) - 1
                        frmGridC.Height = CInt(h / 3) - 1

                        frmViewBase.Top = 0
                        frmViewBase.Left = frmGrid1.Width + 1
                        frmViewBase.Width = CInt(w / 2) - 1
                        frmViewBase.Height = h
                    ElseIf config = "C" Then
                        'Grid1 = 1/4 superior
                        'ViewBase = 1/4 segunda
                        'GridM = 1/4 tercera
                        'GridC = 1/4 inferior

                        frmGrid1.Width = w
                        ' Top to bottom the order here is frmGrid1, frmViewBase, frmGridM,
                        ' frmGridC.
                        frmGrid1.Height = CInt(h / 4) - 1

                        frmViewBase.Top = frmGrid1.Height + 1
                        frmViewBase.Width = w
                        frmViewBase.Height = CInt(h / 4) - 1

                        frmGridM.Top = 2 * frmGrid1.Height + 2
                        frmGridM.Width = w
                        frmGridM.Height = CInt(h / 4) - 1

                        frmGridC.Top = 3 * frmGrid1.Height + 3
                        frmGridC.Width = w
                        frmGridC.Height = CInt(h / 4) - 1
                    ElseIf config = "D" Then
                        'Grid1 = 1/4 superior
                        'GridC = 1/4 segunda
                        'GridM = 1/2 inferior izquierda
                        'ViewBase = 1/2 inferior derecha

                        frmGrid1.Width = w
                        frmGrid1.Height = CInt(h / 4) - 1

                        frmGridC.Top = frmGrid1.Height + 1
                        frmGridC.Width = w
                        frmGridC.Height = CInt(h / 4) - 1

                        frmGridM.Top = 2 * frmGrid1.Height + 2
                        frmGridM.Width = CInt(w / 2) - 1
                        frmGridM.Height = CInt(h / 2) - 1

                        frmViewBase.Top = 2 * frmGrid1.Height + 2
                        frmViewBase.Left = frmGridM.Width + 1
                        frmViewBase.Width = CInt(w / 2) - 1
                        frmViewBase.Height = CInt(h / 2) - 1
                    End If

                End If

            End If

            If num = 5 Then
                ' With five panels the layouts place frmGrid1, frmGrid2, frmGridM, frmGridC and
                ' frmViewBase, and frmSearch is not sized. With all six open (num = 6) no layout
                ' branch runs, and only the Left reset, frmGrid1.Top and the column refit apply.
                config = GetSetting("NORNEDOR", "Settings", "conf_12MCB", "A")

                If config = "A" Then
                    'Grid1 = 1/4 superior izquierda
                    'ViewBase = 1/4 superior derecha
                    'GridM = 1/8 inferior izquierda arriba
                    'GridC = 1/8 inferior izquierda abajo
                    'Grid2 = 1/4 inferior derecha

                    frmGrid1.Width = CInt(w / 2) - 1
                    frmGrid1.Height = CInt(h / 2) - 1

                    frmViewBase.Top = 0
                    frmViewBase.Left = frmGrid1.Width + 1
                    frmViewBase.Width = CInt(w / 2) - 1
                    frmViewBase.Height = CInt(h / 2) - 1

                    frmGridM.Top = frmGrid1.Height + 1
                    frmGridM.Width = CInt(w / 2) - 1
                    ' frmGridM and frmGridC split the lower-left quarter into two eighths.
                    ' Example: h = 600 gives heights of 149 and Tops of 300 and 450, while
                    ' frmGrid2 beside them is 299 high from Top 300.
                    frmGridM.Height = CInt(h / 4) - 1

                    frmGridC.Top = frmGridM.Top + frmGridM.Height + 1
                    frmGridC.Width = CInt(w / 2) - 1
                    frmGridC.Height = CInt(h / 4) - 1

                    frmGrid2.Top = frmGrid1.Height + 1
                    frmGrid2.Left = frmGrid1.Width + 1
                    frmGrid2.Width = CInt(w / 2) - 1
                    frmGrid2.Height = CInt(h / 2) - 1
                ElseIf config = "B" Then
                    'Grid1 = 1/4 izquierda superior
                    'Grid2 = 1/4 izquierda segunda
                    'GridM = 1/4 izquierda tercera
                    'GridC = 1/4 izquierda inferior
                    'ViewBase = 1/2 derecha

                    frmGrid1.Width = CInt(w / 2) - 1
                    frmGrid1.Height = CInt(h / 4) - 1

                    frmGrid2.Top = frmGrid1.Height + 1
                    frmGrid2.Width = CInt(w / 2) - 1
                    frmGrid2.Height = CInt(h / 4) - 1

                    frmGridM.Top = 2 * frmGrid1.Height + 2
                    frmGridM.Width = CInt(w / 2) - 1
                    frmGridM.Height = CInt(h / 4) - 1

                    ' Uses frmGrid2.Height, which equals frmGrid1.Height here, so the Top is the
                    ' same 3 × 149 + 3 = 450 for h = 600.
                    frmGridC.Top = 3 * frmGrid2.Height + 3
                    frmGridC.Width = CInt(w / 2) - 1
                    frmGridC.Height = CInt(h / 4) - 1

                    frmViewBase.Top = 0
                    frmViewBase.Left = frmGrid1.Width + 1
                    frmViewBase.Width = CInt(w / 2) - 1
                    frmViewBase.Height = h

                ElseIf config = "C" Then
                    'Grid1 = 1/4 superior
                    'Grid2 = 1/4 segunda
                    'GridM = 1/4 inferior izquierda arriba
                    'GridC = 1/4 inferior izquierda abajo
                    'ViewBase = 1/2 inferior derecha
                    frmGrid1.Width = w
                    frmGrid1.Height = CInt(h / 4) - 1

                    frmGrid2.Top = frmGrid1.Height + 1
                    frmGrid2.Width = w
                    frmGrid2.Height = CInt(h / 4) - 1

                    frmGridM.Top = 2 * frmGrid1.Height + 2
                    frmGridM.Width = CInt(w / 2) - 1
                    frmGridM.Height = CInt(h / 4) - 1

                    ' The two quarter-height panels on the left fill the same band as frmViewBase
                    ' on the right. For h = 600 both columns run from row 300 to row 598.
                    frmGridC.Top = frmGridM.Top + frmGridM.Height + 1
                    frmGridC.Width = CInt(w / 2) - 1
                    frmGridC.Height = CInt(h / 4) - 1

                    frmViewBase.Top = 2 * frmGrid1.Height + 2
                    frmViewBase.Left = frmGridM.Width + 1
                    frmViewBase.Width = CInt(w / 2) - 1
                    frmViewBase.Height = CInt(h / 2) - 1
                End If
            End If


            'Enviamos las notificaciones de recálculo de tamaño a los controles que 
            'muestran se forma responsiva

            If isOpen("frmGrid1") Then
                ' The refit runs after every size is final, so the columns are computed from the
                ' new widths. Only the four grid forms are called; frmViewBase and frmSearch are
                ' not.
                frmGrid1.ConfigurarAnchoColumnas()
            End If

            If isOpen("frmGrid2") Then
                frmGrid2.ConfigurarAnchoColumnas()
            End If

            If isOpen("frmGridM") Then
                frmGridM.ConfigurarAnchoColumnas()
            End If

            If isOpen("frmGridC") Then
                frmGridC.ConfigurarAnchoColumnas()
            End If

        End If

    End Sub
End Module
