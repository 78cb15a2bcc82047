''' <summary>
''' Prepares the budget object xp_pmt as a copy buffer: it empties its concept, decomposition,
''' measurement and certification tables, pastes either decomposition children or measurement lines
''' into it, and records in the user's registry settings under NORNEDOR/CopyPaste the source path
''' and the idx values the pasted rows now have.
''' </summary>
Module modCopyPaste

    Public Sub PegarPartidasXP()

        Dim id_linea_descomposicion As Long
        Dim lines As String
        Dim i As Integer

        ' Undo recording stays off for the whole rebuild and is turned back on only at the end.
        grabar_deshacer = False

        xp_pmt.Ejecutar("DELETE * FROM Conceptos")
        xp_pmt.Ejecutar("DELETE * FROM Descomposiciones")
        xp_pmt.Ejecutar("DELETE * FROM LineasMedicion")
        xp_pmt.Ejecutar("DELETE * FROM LineasCertificacion")
        xp_pmt.dataset.Clear()

        xp_pmt.Concepto(0).Descomposicion.PegarPartidas(1)

        ' Slash-delimited idx list: children 12 and 15 give "/12/15/", and no children leave just
        ' "/".
        lines = "/"
        With xp_pmt.Concepto(0).Descomposicion
            For i = 0 To .numeroHijos - 1
                id_linea_descomposicion = .data_view(i)("idx")
                lines = lines & id_linea_descomposicion & "/"
            Next
        End With

        SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", xp_pmt.rutaOriginal)
        SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", lines)
        ' Resetting the measurement list to "/" records only decomposition lines for this copy;
        ' PegarLineasXP does the reverse.
        SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", "/")

        grabar_deshacer = True

    End Sub

    Public Sub PegarLineasXP()

        Dim id_linea As Long
        Dim lineas As String
        Dim i As Integer

        grabar_deshacer = False

        xp_pmt.Ejecutar("DELETE * FROM Conceptos")
        xp_pmt.Ejecutar("DELETE * FROM Descomposiciones")
        xp_pmt.Ejecutar("DELETE * FROM LineasMedicion")
        xp_pmt.Ejecutar("DELETE * FROM LineasCertificacion")
        xp_pmt.dataset.Clear()

        xp_pmt.Partida(0).LineasMedicion.PegarLineas(1)

        lineas = "/"
        With xp_pmt.Partida(0).LineasMedicion
            For i = 0 To .numeroLineas - 1
                id_linea = .data_view(i)("idx")
                lineas = lineas & id_linea & "/"
            Next
        End With

        SaveSetting("NORNEDOR", "CopyPaste", "pmt_origen", xp_pmt.rutaOriginal)
        SaveSetting("NORNEDOR", "CopyPaste", "lineasD_origen", "/")
        SaveSetting("NORNEDOR", "CopyPaste", "tablaMC_origen", "LineasMedicion")
        SaveSetting("NORNEDOR", "CopyPaste", "lineasMC_origen", lineas)

        grabar_deshacer = True

    End Sub

End Module
