' Lets the user pick, in two steps, a top-level type and then one of its sub-entries, from option
' lists downloaded as XML and shown as buttons spread over three tool strips. Load disables the
' main environment and fills the strips with the INDICE list. A click stores the item's text and
' code in shared variables, chosen by indice_principal, and then calls Siguiente. Siguiente either
' loads the CONSTRUCCIONES rows for the chosen code, or closes this window, sets base_tipo and
' opens frmOptionsAuto. Closing the window always reactivates the environment.
Imports BrateTo.modVarTypes
Imports BrateTo.modTools
Imports System.Net
Imports System.Data


Public Class frmIndexAuto
    ''' <summary>
    ''' True while the first-level list is shown; it decides which shared variables a click fills
    ''' and what Siguiente and btAnterior do.
    ''' </summary>
    Dim indice_principal As Boolean
    ''' <summary>
    ''' Number of buttons the last CargarOpciones call added; Siguiente reads it to spot an empty
    ''' second-level list.
    ''' </summary>
    Dim total_subfamilias As Integer

#Region "Control de la ventana"
    Private Sub frmIndexAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The window stays hidden until the options are loaded, and is shown only if not
            ' disposed, because CargarOpciones closes it when the download fails.
            Me.Visible = False
            Me.MdiParent = frmMain

            frmMain.Cursor = Cursors.WaitCursor
            frmMain.ActivarBarraProgreso()
            frmMain.txtInfo.Text = "Conectando..."
            My.Application.DoEvents()

            '# Desactivacion
            modTools.DesactivarEntorno()

            indice_principal = True
            gbIndice.Text = "TIPO DE EDIFICACIÓN: Obra en estudio"

            CargarOpciones("INDICE")

            opciones_auto = ""
            opciones_gen_auto = ""

            frmMain.Cursor = Cursors.Default

            frmMain.txtInfo.Text = ""
            frmMain.DesactivarBarraProgreso()

            If Not Me.IsDisposed Then Me.Show()
        Catch ex As Exception
            modTools.AddLog("frmIndexAuto.btCancelar_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub frmIndexAuto_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            '# Restaurar entorno
            modTools.ActivarEntorno()
        Catch ex As Exception
            modTools.AddLog("frmIndexAuto.FormClosed: " & ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Downloads the XML for tipo into a DataSet and turns each row into a button. On any download
    ''' or parse error it closes the form, resets the main window's cursor, status text and progress
    ''' bar, logs the error, shows a message and returns with the strips left empty.
    ''' </summary>
    Private Sub CargarOpciones(ByVal tipo As String)
        Dim nfont As New Font("Tahoma", 8, FontStyle.Bold)

        tsOpciones1.Items.Clear()
        tsOpciones2.Items.Clear()
        tsOpciones3.Items.Clear()

        Dim RequestServ As WebRequest
        Dim RespServ As WebResponse = Nothing
        Dim ServStream As IO.Stream = Nothing
        Dim mydata As DataSet

        Try
            If tipo = "INDICE" Then
                RequestServ = WebRequest.Create("http://www.budgetdata.example/v9/2017/INDICE.xml")
            Else
                RequestServ = WebRequest.Create("http://www.budgetdata.example/v9/2017/CONSTRUCCIONES.xml")
            End If
            RespServ = RequestServ.GetResponse()
            ServStream = RespServ.GetResponseStream() 'para posteriormente leerlo con un Stream
            mydata = New DataSet
            mydata.ReadXml(ServStream)
        Catch ex As Exception
            Me.Close()

            frmMain.Cursor = Cursors.Default
            frmMain.txtInfo.Text = ""
            frmMain.DesactivarBarraProgreso()
            modTools.AddLog("frmIndexAuto.CargarOpciones: " & ex.Message)
            MessageBox.Show("Error de conexión con el servidor (INDICE.xml)")
            Exit Sub

        Finally
            ' Runs on success and on the early Exit Sub alike, so the stream and the response are
            ' closed either way.
            If ServStream IsNot Nothing Then ServStream.Close()
            If RespServ IsNot Nothing Then RespServ.Close()
        End Try

        Dim MyView As DataView
        If tipo = "INDICE" Then
            MyView = New DataView(mydata.Tables(tipo), "", "", DataViewRowState.Added)
        Else
            ' Only rows whose capitulo equals the code picked in the first step are kept, sorted
            ' by codigo; for example, codigo_indice "03" gives the filter [capitulo]='03'.
            MyView = New DataView(mydata.Tables(tipo), "[capitulo]='" & codigo_indice & "'", "codigo", DataViewRowState.Added)
        End If

        total_subfamilias = 0

        Dim j As Integer = 0
        For i As Integer = 0 To MyView.Count - 1
            Dim childItem As New ToolStripButton
            childItem.Text = MyView(i).Item("texto")
            childItem.Tag = MyView(i).Item("codigo")
            childItem.Font = nfont
            childItem.TextAlign = ContentAlignment.MiddleLeft
            childItem.DisplayStyle = ToolStripItemDisplayStyle.Text
            ' Inactive rows still appear, but as disabled buttons that cannot be clicked.
            childItem.Enabled = CBool(MyView(i).Item("activado"))
            childItem.AutoSize = False
            childItem.Width = 210
            childItem.Height = 20

            '# Añadir las opciones al menu
            If j < 8 Then
                tsOpciones1.Items.Add(childItem)
            Else
                If j < 16 Then
                    tsOpciones2.Items.Add(childItem)
                Else
                    tsOpciones3.Items.Add(childItem)
                End If
            End If
            j = j + 1

            ' Set on every pass, so it ends equal to the row count, and it stays 0 when the view
            ' is empty.
            total_subfamilias = j
        Next

    End Sub

    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        ' From the first list, Back returns to frmInitAuto; from the second, it reloads the first
        ' list and resets the step flag.
        If indice_principal Then
            Me.Close()
            frmInitAuto.Show()
        Else
            indice_principal = True
            gbIndice.Text = "TIPO DE EDIFICACIÓN: Obra en estudio"

            CargarOpciones("INDICE")
        End If
    End Sub

    ''' <summary>
    ''' Advances one step. It is called after a click has already stored the chosen text and code.
    ''' </summary>
    Sub Siguiente()

        frmMain.Cursor = Cursors.WaitCursor

        If indice_principal Then

            indice_principal = False
            gbIndice.Text = UCase(nombre_indice)

            CargarOpciones("CONSTRUCCIONES")

            ' With no sub-entries, the second step is skipped and base_tipo is the code plus "00";
            ' for example, "05" becomes "0500".
            If total_subfamilias = 0 Then
                Me.Close()
                base_tipo = codigo_indice & "00"
                frmOptionsAuto.Show()
            End If

        Else

            Me.Close()
            ' base_tipo joins both codes, for example "05" and "12" give "0512".
            base_tipo = codigo_indice & codigo_construcciones
            frmOptionsAuto.Show()

        End If

        frmMain.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The three strip handlers are identical, since an item's strip depends only on its position
    ''' in the list.
    ''' </summary>
    Private Sub tsOpciones1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsOpciones1.ItemClicked
        If indice_principal Then
            nombre_indice = e.ClickedItem.Text
            codigo_indice = e.ClickedItem.Tag
        Else
            nombre_construcciones = e.ClickedItem.Text
            codigo_construcciones = e.ClickedItem.Tag
        End If

        Siguiente()

    End Sub

    Private Sub tsOpciones2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsOpciones2.ItemClicked
        If indice_principal Then
            nombre_indice = e.ClickedItem.Text
            codigo_indice = e.ClickedItem.Tag
        Else
            nombre_construcciones = e.ClickedItem.Text
            codigo_construcciones = e.ClickedItem.Tag
        End If

        Siguiente()

    End Sub

    Private Sub tsOpciones3_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsOpciones3.ItemClicked
        If indice_principal Then
            nombre_indice = e.ClickedItem.Text
            codigo_indice = e.ClickedItem.Tag
        Else
            nombre_construcciones = e.ClickedItem.Text
            codigo_construcciones = e.ClickedItem.Tag
        End If

        Siguiente()

    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which reactivates the environment.
    ''' </summary>
    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

End Class
