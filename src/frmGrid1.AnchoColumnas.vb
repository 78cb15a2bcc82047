' Sizes the form's FlexGrid and places the flpSubirNivel button over it. ConfigurarAnchoColumnas
' first sets the grid height from the form height. Then, for each of the developer, chapter and
' item views whose flag is set, it gives each named column a width from pmt.GetOtrosDatos under a
' cfg key, passing a literal or a GetSetting registry read as the second argument. Forms narrower
' than half of frmMain read a separate key set whose names end in "2". Column widths are assigned
' before the grid width is fitted and before the button is placed, because both of those steps
' read column Right, Left and WidthDisplay.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid.Util


Imports BrateTo.modTools
Imports BrateTo.modVarTypes


Partial Public Class frmGrid1
    Inherits System.Windows.Forms.Form

    Public Sub ConfigurarAnchoColumnas()
        'Verificación de bordes para evitar que salgan las barras de desplazamiento
        If windows_vista Then
            ' Vista takes off 34 px and other systems 25, so a 600 px form gives a 566 or 575 px
            ' grid.
            FlexGrid.Height = Me.Height - 34
        Else
            FlexGrid.Height = Me.Height - 25
        End If

        '---------------------
        'Sólo para programadores
        '---------------------
        If version_desarrolladores Then
            ' Runs only when version_desarrolladores is set; the condiciones and formula columns
            ' each get a second argument of 300.
            Dim ancho_condiciones As Integer = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_condiciones", 300))
            Dim ancho_formula As Integer = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_formula", 300))

            FlexGrid.Cols("condiciones").Width = ancho_condiciones
            FlexGrid.Cols("formula").Width = ancho_formula
        End If

        '----------------
        'Para capitulos
        '-----------------
        If vista_capitulos Then
            Dim ancho_codigo As Integer
            Dim ancho_textocorto As Integer
            Dim ancho_imp_tipo As Integer
            Dim ancho_imp_real As Integer
            Dim ancho_imp_cert As Integer
            Dim ancho_porcentaje As Integer
            Dim ancho_desv_tipo As Integer
            Dim ancho_resumen As Integer

            ' 2.0# is a Double literal, so the threshold is exact half: with frmMain at 1200 px, a
            ' form under 600 px wide reads the "2" keys with their smaller defaults (90 instead of
            ' 125 for the amounts).
            If Me.Width < (frmMain.Width) / 2.0# Then
                'Para el grid de abajo
                ancho_codigo = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_codigo2", GetSetting("NORNEDOR", "Settings", "config_PC2", "76")))
                ancho_textocorto = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_textocorto2", 200))
                ancho_imp_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_imp_tipo2", 90))
                ancho_imp_real = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_imp_real2", 90))
                ancho_imp_cert = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_imp_cert2", 90))
                ancho_porcentaje = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_porcentaje2", 40))
                ancho_desv_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_desv_tipo2", 40))
                ancho_resumen = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_resumen2", 140))

            Else
                'Para el grid de arriba
                ancho_codigo = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_codigo", GetSetting("NORNEDOR", "Settings", "config_PC", "76")))
                ancho_textocorto = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_textocorto", 300))
                ancho_imp_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_imp_tipo", 125))
                ancho_imp_real = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_imp_real", 125))
                ancho_imp_cert = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_imp_cert", 125))
                ancho_porcentaje = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_porcentaje", 40))
                ancho_desv_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_desv_tipo", 40))
                ancho_resumen = modTools.TInt(pmt.GetOtrosDatos("cfg1c_ancho_resumen", 140))
            End If

            ' Widths are applied only after every value is read; columns are looked up by name, so
            ' the grid must already define these keys.
            FlexGrid.Cols("codigo").Width = ancho_codigo
            FlexGrid.Cols("textocorto").Width = ancho_textocorto
            FlexGrid.Cols("imp_tipo").Width = ancho_imp_tipo
            FlexGrid.Cols("imp_real").Width = ancho_imp_real
            FlexGrid.Cols("imp_cert").Width = ancho_imp_cert
            FlexGrid.Cols("porcentaje").Width = ancho_porcentaje
            FlexGrid.Cols("desv_tipo").Width = ancho_desv_tipo
            FlexGrid.Cols("resumen").Width = ancho_resumen
        End If


        '------------------
        'Para partidas
        '------------------
        If vista_partidas Then
            ' This block is a separate If, not an ElseIf of the chapter block, so both run when
            ' both flags are set and the later assignments win for shared columns.
            Dim ancho_codigo As Integer
            Dim ancho_ud As Integer
            Dim ancho_textocorto As Integer
            Dim ancho_precio As Integer

            Dim ancho_cant_real As Integer
            Dim ancho_cant_tipo As Integer
            Dim ancho_cant_cert As Integer

            Dim ancho_imp_real As Integer
            Dim ancho_imp_tipo As Integer
            Dim ancho_imp_cert As Integer

            Dim ancho_porcentaje As Integer
            Dim ancho_desv_tipo As Integer
            Dim ancho_resumen As Integer

            If Me.Width < (frmMain.Width) / 2.0# Then

                'Para el grid de abajo
                ancho_codigo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_codigo2", GetSetting("NORNEDOR", "Settings", "config_PC2", "76")))
                ancho_ud = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_ud2", GetSetting("NORNEDOR", "Settings", "config_PU2", "30")))
                ancho_textocorto = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_textocorto2", GetSetting("NORNEDOR", "Settings", "config_PD2", "130")))
                ancho_precio = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_precio2", GetSetting("NORNEDOR", "Settings", "config_PP2", "55")))

                ancho_cant_real = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cant_real2", GetSetting("NORNEDOR", "Settings", "config_PCR2", "60")))
                ancho_cant_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cant_tipo2", GetSetting("NORNEDOR", "Settings", "config_PCT2", "65")))
                ancho_cant_cert = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cant_cert2", GetSetting("NORNEDOR", "Settings", "config_PCC2", "70")))

                ancho_imp_real = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_imp_real2", GetSetting("NORNEDOR", "Settings", "config_PIR2", "90")))
                ancho_imp_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_imp_tipo2", GetSetting("NORNEDOR", "Settings", "config_PIT2", "90")))
                ancho_imp_cert = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_imp_cert2", GetSetting("NORNEDOR", "Settings", "config_PIC2", "90")))

                ancho_porcentaje = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_porcentaje2", GetSetting("NORNEDOR", "Settings", "config_PR2", "40")))
                ' Percentage and desv_tipo both pass config_PR2 as their registry key, so a single
                ' stored value becomes the second argument for both.
                ancho_desv_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_desv_tipo2", GetSetting("NORNEDOR", "Settings", "config_PR2", "40")))
                ancho_resumen = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_resumen2", GetSetting("NORNEDOR", "Settings", "config_PRS2", "140")))


            Else

                'Para el grid de arriba
                ancho_codigo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_codigo", GetSetting("NORNEDOR", "Settings", "config_PC", "76")))
                ancho_ud = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_ud", GetSetting("NORNEDOR", "Settings", "config_PU", "30")))

                ' Only textocorto on the upper grid gets a screen-dependent default: 300 above
                ' 1024 px; otherwise 235 on Vista or 243 elsewhere. All of these calls read the
                ' same config_PD key, so the literal matters only when that key is absent.
                If My.Computer.Screen.Bounds.Width > 1024 Then
                    ancho_textocorto = modTools.TInt(GetSetting("NORNEDOR", "Settings", "config_PD", "300"))
                Else
                    If windows_vista Then
                        ancho_textocorto = modTools.TInt(GetSetting("NORNEDOR", "Settings", "config_PD", "235"))
                    Else
                        ancho_textocorto = modTools.TInt(GetSetting("NORNEDOR", "Settings", "config_PD", "243")) 'El canto 20px scroll
                    End If
                    ' ScrollBarsVisible is read before this call resizes any column, so it
                    ' reflects the layout left by the previous pass; e.g. a 1024 px screen,
                    ' non-Vista, with a horizontal bar showing gives 223.
                    If FlexGrid.ScrollBarsVisible = ScrollBars.Both Or FlexGrid.ScrollBarsVisible = ScrollBars.Horizontal Then
                        'Hay que reducir el con porque la impresión se pone al ancho de página y sale una columna mas pequeña
                        If windows_vista Then
                            ancho_textocorto = modTools.TInt(GetSetting("NORNEDOR", "Settings", "config_PD", "218"))
                        Else
                            ancho_textocorto = modTools.TInt(GetSetting("NORNEDOR", "Settings", "config_PD", "223")) 'El canto 20px scroll
                        End If
                    End If

                End If

                ' The width worked out above is passed as the second argument to the
                ' cfg1p_ancho_textocorto lookup instead of a literal or direct registry read.
                ancho_textocorto = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_textocorto", ancho_textocorto))

                ancho_precio = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_precio", GetSetting("NORNEDOR", "Settings", "config_PP", "70")))

                ancho_cant_real = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cant_real", GetSetting("NORNEDOR", "Settings", "config_PCR", "65")))
                ancho_cant_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cant_tipo", GetSetting("NORNEDOR", "Settings", "config_PCT", "65")))
                ancho_cant_cert = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cant_cert", GetSetting("NORNEDOR", "Settings", "config_PCC", "70")))

                ancho_imp_real = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_imp_real", GetSetting("NORNEDOR", "Settings", "config_PIR", "110")))
                ancho_imp_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_imp_tipo", GetSetting("NORNEDOR", "Settings", "config_PIT", "110")))
                ancho_imp_cert = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_imp_cert", GetSetting("NORNEDOR", "Settings", "config_PIC", "90")))

                ancho_porcentaje = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_porcentaje", GetSetting("NORNEDOR", "Settings", "config_PR", "40")))
                ancho_desv_tipo = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_desv_tipo", GetSetting("NORNEDOR", "Settings", "config_PR", "40")))
                ancho_resumen = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_resumen", GetSetting("NORNEDOR", "Settings", "config_PRS", "140")))

            End If

            'Para la configuracion del RTF
            Dim ancho_cc1 As Integer
            Dim ancho_cc2 As Integer
            Dim ancho_cc3 As Integer
            Dim ancho_cc4 As Integer

            ' The four cc columns are read from the same keys whatever grid branch was taken, with
            ' no "2" suffix and no registry fallback, each with 40 as the second argument.
            ancho_cc1 = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cc1", 40))
            ancho_cc2 = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cc2", 40))
            ancho_cc3 = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cc3", 40))
            ancho_cc4 = modTools.TInt(pmt.GetOtrosDatos("cfg1p_ancho_cc4", 40))

            FlexGrid.Cols("codigo").Width = ancho_codigo
            FlexGrid.Cols("ud").Width = ancho_ud
            FlexGrid.Cols("textocorto").Width = ancho_textocorto
            FlexGrid.Cols("precio").Width = ancho_precio

            FlexGrid.Cols("cant_real").Width = ancho_cant_real
            FlexGrid.Cols("cant_tipo").Width = ancho_cant_tipo
            FlexGrid.Cols("cant_cert").Width = ancho_cant_cert

            FlexGrid.Cols("imp_real").Width = ancho_imp_real
            FlexGrid.Cols("imp_tipo").Width = ancho_imp_tipo
            FlexGrid.Cols("imp_cert").Width = ancho_imp_cert

            FlexGrid.Cols("porcentaje").Width = ancho_porcentaje
            FlexGrid.Cols("desv_tipo").Width = ancho_desv_tipo
            FlexGrid.Cols("resumen").Width = ancho_resumen

            FlexGrid.Cols("cc1").Width = ancho_cc1
            FlexGrid.Cols("cc2").Width = ancho_cc2
            FlexGrid.Cols("cc3").Width = ancho_cc3
            FlexGrid.Cols("cc4").Width = ancho_cc4
        End If


        'Ajuste del tamaño del grid al grid
        If FlexGrid.ScrollBarsVisible = ScrollBars.Vertical Or FlexGrid.ScrollBarsVisible = ScrollBars.Both Then
            ' With a vertical bar showing, the grid is made 21 px wider than its last column's
            ' right edge, e.g. Right 900 gives 921, leaving room for the bar.
            FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
        Else
            ' The columns are also fitted when the height matches the last row's bottom plus 3
            ' exactly; any other height makes the grid fill the form instead.
            If FlexGrid.Height = FlexGrid.Rows(FlexGrid.Rows.Count - 1).Bottom + 3 Then
                FlexGrid.Width = FlexGrid.Cols(FlexGrid.Cols.Count - 1).Right + 21
            Else
                If windows_vista Then
                    ' Fills the form minus its border: a 1000 px form yields 985 on Vista or 995
                    ' elsewhere.
                    FlexGrid.Width = Me.Width - 15
                Else
                    FlexGrid.Width = Me.Width - 5
                End If
            End If
        End If

        ' Skipped while isOpening is set, so the button is positioned only on later calls.
        If Not isOpening Then
            flpSubirNivel.Top = 4 + FlexGrid.Top
            ' FlexGrid.Left is added to turn grid coordinates into form coordinates, putting the
            ' button 30 px inside the right edge of textocorto; e.g. column Left 106, WidthDisplay
            ' 300, grid Left 0 gives 376.
            flpSubirNivel.Left = FlexGrid.Cols("textocorto").Left _
                               + FlexGrid.Cols("textocorto").WidthDisplay - 30 + FlexGrid.Left
            ' Brought to front so the grid, a sibling control, does not cover it.
            flpSubirNivel.BringToFront()

            ' Hidden at the root path "/" or when it would start within 50 px of the grid's right
            ' edge, e.g. Left 960 on a 1000 px grid.
            If ruta_grid1 = "/" Or flpSubirNivel.Left > (FlexGrid.Width - 50) Then
                flpSubirNivel.Visible = False
            Else
                flpSubirNivel.Visible = True
            End If
        End If


    End Sub


End Class
