''' <summary>
''' Collects the spreadsheet cells (column then row) where the chapter and subchapter code, text and
''' amount sit, and keeps them between runs under the NORNEDOR/CfgXLS settings. Loading makes the
''' form an MDI child of frmMain, calls DesactivarEntorno and refills the six boxes from the
''' settings. Any close saves the boxes back. Continuar uppercases and saves the addresses, then
''' checks them, requiring chapter data and a subchapter code whenever any subchapter box is filled.
''' On success it records con_subcapitulos and hands over to frmExcel_Partidas, while Cancelar calls
''' ActivarEntorno before closing.
''' </summary>
Public Class frmExcel_Capitulos


    ''' <summary>
    ''' Runs on every close, including the Me.Close calls in both buttons, so whatever the boxes
    ''' hold at that moment becomes the default for the next opening.
    ''' </summary>
    Private Sub frmExcel_Capitulos_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        'para poder recuperar las celdas de capitulo y subcapitulos de la ejecución anterior
        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_capitulo", tbCodigoCapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_texto_capitulo", tbTextoCapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_capitulo", tbImporteCapitulo.Text.ToUpper)

        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_subcapitulo", tbCodigoSubcapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_texto_subcapitulo", tbTextoSubcapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_subcapitulo", tbImporteSubcapitulo.Text.ToUpper)

    End Sub

    Private Sub frmExcel_Capitulos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only the Cancel handler calls ActivarEntorno to balance this call; the Continuar path
        ' leaves it unbalanced.
        Me.MdiParent = frmMain
        DesactivarEntorno()

        ' A missing key falls back to an empty box, as on a first run.
        tbCodigoCapitulo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_codigo_capitulo", "")
        tbTextoCapitulo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_texto_capitulo", "")
        tbImporteCapitulo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_importe_capitulo", "")
        tbCodigoSubcapitulo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_codigo_subcapitulo", "")
        tbTextoSubcapitulo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_texto_subcapitulo", "")
        tbImporteSubcapitulo.Text = GetSetting("NORNEDOR", "CfgXLS", "celda_importe_subcapitulo", "")

        'para poder introducir directamente los datos
        tbCodigoCapitulo.SelectAll()


    End Sub

#Region "Botones"
    ''' <summary>
    ''' Normalises, saves and validates the six addresses, and only closes and opens
    ''' frmExcel_Partidas when every check passes.
    ''' </summary>
    Private Sub btContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContinuar.Click

        'por si el usuario los escribe en minúsculas
        tbCodigoCapitulo.Text = tbCodigoCapitulo.Text.ToUpper
        tbTextoCapitulo.Text = tbTextoCapitulo.Text.ToUpper
        tbImporteCapitulo.Text = tbImporteCapitulo.Text.ToUpper

        tbCodigoSubcapitulo.Text = tbCodigoSubcapitulo.Text.ToUpper
        tbTextoSubcapitulo.Text = tbTextoSubcapitulo.Text.ToUpper
        tbImporteSubcapitulo.Text = tbImporteSubcapitulo.Text.ToUpper

        'para poder recuperar las celdas de capitulo y subcapitulos de la ejecución anterior
        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_capitulo", tbCodigoCapitulo.Text.ToUpper)
        ' The save comes before any check, so even an address rejected below is offered again next
        ' time.
        SaveSetting("NORNEDOR", "CfgXLS", "celda_texto_capitulo", tbTextoCapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_capitulo", tbImporteCapitulo.Text.ToUpper)

        SaveSetting("NORNEDOR", "CfgXLS", "celda_codigo_subcapitulo", tbCodigoSubcapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_texto_subcapitulo", tbTextoSubcapitulo.Text.ToUpper)
        SaveSetting("NORNEDOR", "CfgXLS", "celda_importe_subcapitulo", tbImporteSubcapitulo.Text.ToUpper)

        Dim CapituloConDatos As Boolean
        Dim SubcapConteDatos As Boolean

        ' One character cannot hold both a column and a row, so "B" is rejected here, while "B7"
        ' and an empty box both go on to the next checks.
        If tbCodigoCapitulo.Text.Length = 1 Or tbTextoCapitulo.Text.Length = 1 Or tbImporteCapitulo.Text.Length = 1 Or _
        tbCodigoSubcapitulo.Text.Length = 1 Or tbTextoSubcapitulo.Text.Length = 1 Or tbImporteSubcapitulo.Text.Length = 1 Then

            MessageBox.Show("Error en los datos introducidos, recuerde que las celdas tienen el formato" & vbCrLf & _
            "(columna)(fila), por ejemplo: B7", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else

            ' The first False from esValidaCelda ends the click with the form still open, and none
            ' of the later checks or settings writes run.
            If esValidaCelda(tbCodigoCapitulo.Text) = False Then Exit Sub
            If esValidaCelda(tbTextoCapitulo.Text) = False Then Exit Sub
            If esValidaCelda(tbImporteCapitulo.Text) = False Then Exit Sub
            If esValidaCelda(tbCodigoSubcapitulo.Text) = False Then Exit Sub
            If esValidaCelda(tbTextoSubcapitulo.Text) = False Then Exit Sub
            If esValidaCelda(tbImporteSubcapitulo.Text) = False Then Exit Sub


            ' A group counts as present if any one of its three boxes is filled; for example, only
            ' a chapter text cell of B5 makes CapituloConDatos True.
            If tbCodigoCapitulo.Text <> "" Or tbImporteCapitulo.Text <> "" Or tbTextoCapitulo.Text <> "" Then
                CapituloConDatos = True
            Else
                CapituloConDatos = False
            End If

            If tbCodigoSubcapitulo.Text <> "" Or tbImporteSubcapitulo.Text <> "" Or tbTextoSubcapitulo.Text <> "" Then
                SubcapConteDatos = True
            Else
                SubcapConteDatos = False
            End If


            ' Without chapter data the form stays open either way, and the subchapter-only warning
            ' simply falls past the outer End If without saving con_subcapitulos or opening the
            ' next form.
            If Not CapituloConDatos Then
                If Not SubcapConteDatos Then
                    MessageBox.Show( _
                       "   Es necesario que exista al menos un capítulo en el presupuesto, " & vbCrLf & _
                       "en caso contrario añada una fila antes de la primera partida con un " & vbCrLf & _
                       "capítulo, por ejemplo introduzca C01 como código en la columna A y " & vbCrLf & _
                       "CAPITULO UNO como texto en la columna B (ponga un tamaño de fuente " & vbCrLf & _
                       "superior al de las partidas para que pueda diferenciarse de éstas.", _
                       "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    MessageBox.Show( _
                        "Si no hay capítulos no puede haber subcapítulos.", _
                        "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Else

                'si hay subcapitulos en el presupuesto #####################
                If SubcapConteDatos Then
                    'comprobamos que haya código de subcapítulo
                    If tbCodigoSubcapitulo.Text = "" Then
                        MessageBox.Show( _
                           "Si los subcapítulos no traen código deberá asignarles uno " & vbCrLf & _
                           "(por ejemplo C01_01, C01_02, ...) Tenga en cuenta que dichos códigos " & vbCrLf & _
                           "deberá situarlos en la misma columna y con el mismo formato que " & vbCrLf & _
                           "el primer subcapítulo que deberá indicar como muestra.", _
                           "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Reached only with chapter data and a filled subchapter code cell, because
                    ' subchapter text or amount without a code was stopped just above.
                    SaveSetting("NORNEDOR", "CfgXLS", "con_subcapitulos", "SI")
                Else
                    SaveSetting("NORNEDOR", "CfgXLS", "con_subcapitulos", "NO")
                End If

                ' Closing first fires FormClosed, which saves the six addresses again, and then
                ' the next form is shown.
                Me.Close()
                frmExcel_Partidas.Show()

            End If
        End If

    End Sub


    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click

        ' Balances the DesactivarEntorno call made at load, and FormClosed still saves the current
        ' boxes.
        ActivarEntorno()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Only clears the boxes, and the stored settings follow on the next close or Continuar.
    ''' </summary>
    Private Sub btEliminarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEliminarDatos.Click

        tbCodigoCapitulo.Text = ""
        tbTextoCapitulo.Text = ""
        tbImporteCapitulo.Text = ""

        tbCodigoSubcapitulo.Text = ""
        tbTextoSubcapitulo.Text = ""
        tbImporteSubcapitulo.Text = ""

    End Sub
#End Region


End Class
