Public Class frmMoveTo
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = frmMain ' Mono makes an MDI child only while its window doesn't exist yet
    End Sub

    Private Sub frmMoveTo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Cargamos la lista de capítulos
            Dim cmdCapitulos As OleDb.OleDbCommand
            Dim stCodigo, stTexto, stCmd As String
            Dim oConcepto As clsConcepto
            Dim dvCapitulos As Data.DataView
            Dim nPos As Integer
            Dim idEsteConcepto As Long ' Idx del concepto actual
            Dim idPadre, idAbuelo As Long ' Idx  padre y abuelo del concepto actual
            Dim idPartida As Long ' Idx de la partida seleccionada
            Dim fila As Integer ' Pasaremos un Integer para que no reste 1
            Dim oPartida As clsPartida
            Dim aadDatos As OleDb.OleDbDataAdapter
            Dim cjtDatos As DataSet

            ' Kept hidden until the height and suggested code are set; Show below reveals it.
            Me.Visible = False

            ' Mostrar con altura reducida.
            Me.Height = 180

            ' Must stay paired with ActivarEntorno in FormClosed.
            DesactivarEntorno()
            ' Generamos la lista de capítulos
            cbCapitulos.Items.Clear()

            stCmd = "SELECT codigo, textocorto FROM Conceptos WHERE [esCap]=True ORDER BY [codigo]"
            cmdCapitulos = New OleDb.OleDbCommand(stCmd, pmt.cnn)

            aadDatos = New OleDb.OleDbDataAdapter(cmdCapitulos)

            ' Creamos la tabla vacia donde se insertara el contenido del recordset
            cjtDatos = New DataSet
            aadDatos.Fill(cjtDatos, "Capitulos")

            dvCapitulos = New Data.DataView(cjtDatos.Tables("Capitulos"))
            For nPos = 0 To dvCapitulos.Count - 1
                stCodigo = dvCapitulos(nPos)("codigo").ToString
                stTexto = dvCapitulos(nPos)("textocorto").ToString
                cbCapitulos.Items.Add(stCodigo & " " & stTexto)
            Next

            ' Establemecemos el tamaño optimo del formulario
            For fila = 2 To frmGrid1.FlexGrid.Rows.Count - 2
                If frmGrid1.FlexGrid.Rows(fila).Selected Then
                    idPartida = CLng(frmGrid1.FlexGrid.GetData(fila, "idx").ToString)
                    If idPartida > 0 Then
                        oPartida = pmt.Partida(idPartida)
                        idEsteConcepto = oPartida.GetDataLong("hijo")
                        oConcepto = pmt.Concepto(idEsteConcepto)
                        If oConcepto.esCapitulo Then
                            Me.Height = 240
                        End If
                    End If
                End If
            Next

            ' Sugerimos la subida un nivel
            If ruta_grid1 <> "/" Then
                idAbuelo = GetLastNode(ruta_grid1)
                If ruta_grid1 <> "/" & idAbuelo & "/" Then
                    idPadre = GetLastNode(GetLeftRoute(ruta_grid1))
                    tbCodigo.Text = pmt.Concepto(idPadre).GetDataCodigo
                End If
            End If
            Me.Show()
            btMover.Focus()
        Catch er As Exception
            AddLog("frmMoveTo.Load: " & er.Message)
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub frmMoveTo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ActivarEntorno()
        frmGrid1.Focus()
    End Sub

    Private Sub btMover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMover.Click
        ' An empty code leaves the dialog open and moves nothing.
        If tbCodigo.Text = "" Then
            ' Si el codigo está vacío puede ser debido a que se haya seleccionado un capítulo de la lista
            ' En ese caso, no interesa nada, dejamos que salte al bloque de abajo y se sale.
            Exit Sub
        End If

        frmMain.Cursor = Cursors.WaitCursor
        Try
            frmGrid1.MoveTo(tbCodigo.Text)
        Catch er As Exception
            MessageBox.Show("Se produjo un error al realizar el movimiento, es posible que no se hayan completado todos los cambios")
        End Try
        ' Reached even when MoveTo fails, and the dialog closes either way.
        frmMain.Cursor = Cursors.Default

        Me.Close()
    End Sub

    Private Sub cbCapitulos_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCapitulos.SelectedValueChanged
        Try
            ' Each list item is built as code & " " & text, so the code is whatever comes before
            ' the first space. For example, "C01 Cimentaciones" gives "C01". If an item has no
            ' space, Substring throws, and the error is only logged.
            tbCodigo.Text = cbCapitulos.Text.Substring(0, cbCapitulos.Text.IndexOf(" "))
        Catch er As Exception
            AddLog("frmMoveTo.cbCapitulos_SelectedValueChanged: " & er.Message)
        End Try
    End Sub

    Private Sub btMoverRaiz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMoverRaiz.Click
        frmMain.Cursor = Cursors.WaitCursor
        Try
            frmGrid1.MoveTo("/")
        Catch er As Exception
            MessageBox.Show("Se produjo un error al realizar el movimiento, es posible que no se hayan completado todos los cambios")
        End Try
        frmMain.Cursor = Cursors.Default

        Me.Close()
    End Sub
End Class
