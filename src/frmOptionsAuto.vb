Imports System.Net
Imports System.IO

''' <summary>
''' Wizard step. Each pick appends the button's Tag to codigo_opciones, and the next level is read
''' from rows whose codigo is base_tipo followed by that code.
''' </summary>
Public Class frmOptionsAuto

    ''' <summary>
    ''' One-based number of the step being chosen. opciones(opcion) holds the Tag picked at that
    ''' step.
    ''' </summary>
    Private opcion As Integer
    Private nombre_opcion As String

    Private Sub frmOptionsAuto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept hidden until the option table is built, then shown at the end of Load.
        Me.Visible = False
        Me.MdiParent = frmMain
        DesactivarEntorno()
        frmMain.Cursor = Cursors.WaitCursor

        ' limpiar la lista:
        lbOpciones.Items.Clear()
        ' añadir entrada inicial:
        Dim texto As String = nombre_indice + " ( " + nombre_construcciones + " ) "
        lbOpciones.Items.Add(texto)
        ' crear archivo XML:
        opciones_auto = XMLTag("OPCIONES", XMLTag("OPCION 0", texto))
        ' Step 0 in the XML is the initial entry, so choices start at 1.
        opcion = 1
        codigo_opciones = ""
        tabla_tipo = base_tipo

        ' eliminar archivo de opciones:
        EliminarArchivo(My.Application.Info.DirectoryPath + "\Temp\opciones_" + base_tipo + ".xml")
        ' conectar con el servidor y ver si está disponible el archivo xml:
        If Not ExisteArchivo(My.Application.Info.DirectoryPath + "\Temp\opciones_" + base_tipo + ".xml") Then
            DescargarArchivo("http://www.presupuestos.example/v9/2017/" + codigo_indice + "/" + base_tipo + ".xml", My.Application.Info.DirectoryPath + "\Temp\opciones_" + base_tipo + ".xml")
        End If
        ' cargar tabla de opciones:
        CargarTablaOpciones()
        frmMain.Cursor = Cursors.Default
        If Not Me.IsDisposed Then Me.Show()

    End Sub

    ''' <summary>
    ''' Undoes the DesactivarEntorno call made in Load.
    ''' </summary>
    Private Sub frmOptionsAuto_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ActivarEntorno()
    End Sub

    Private Sub btAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAnterior.Click
        ' volver a la opción anterior:
        frmMain.Cursor = Cursors.WaitCursor
        ' No choice has been made yet, so going back leaves this form for the index form.
        If opcion = 1 Then
            Close()
            frmIndexAuto.Show()
            frmIndexAuto.Siguiente()
        Else
            Dim existe As Boolean
            Dim indopc As Integer
            Dim indtool As Integer
            Dim op_ant As Integer
            ' desactivar entorno:
            Me.Enabled = False
            ' calcular la opción seleccionada anterior:
            op_ant = opcion - 1
            ' limpiar la lista:
            lbOpciones.Items.Clear()
            ' añadir entrada inicial:
            lbOpciones.Items.Add(nombre_indice + " ( " + nombre_construcciones + " ) ")
            ' reinicializar:
            opcion = 1
            codigo_opciones = ""
            tabla_tipo = base_tipo
            ' cargar tabla de opciones:
            CargarTablaOpciones()
            ' repetir el bucle con las opciones anteriores:
            For indopc = 1 To op_ant - 1
                existe = False
                indtool = 0
                ' buscar la opción en tsOpciones1:
                While Not existe And indtool < tsOpciones1.Items.Count
                    ' Options are matched by Tag (the destino value), not by their visible text.
                    If CStr(tsOpciones1.Items(indtool).Tag) = opciones(indopc) Then
                        existe = True
                    Else
                        indtool += 1
                    End If
                End While
                If existe Then
                    nombre_opcion = tsOpciones1.Items(indtool).Text
                    ' Each replay advances opcion by one, so Siguiente reads the same opciones
                    ' entry as indopc.
                    Siguiente()
                Else
                    indtool = 0
                    ' buscar la opción en tsOpciones2:
                    While Not existe And indtool < tsOpciones2.Items.Count
                        If CStr(tsOpciones2.Items(indtool).Tag) = opciones(indopc) Then
                            existe = True
                        Else
                            indtool += 1
                        End If
                    End While
                    If existe Then
                        nombre_opcion = tsOpciones2.Items(indtool).Text
                        Siguiente()
                    End If

                End If
            Next
            ' volver a activar el entorno:
            Me.Enabled = True
        End If
        frmMain.Cursor = Cursors.Default
    End Sub

    Private Sub CargarTablaOpciones()

        Dim laFuente As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim laTabla As DataSet
        Try
            Dim filename As String = codigo_indice + ".tpm"

            ' create a WebRequest object for the specified file.
            Dim fileRequest As WebRequest = _
                HttpWebRequest.Create(My.Application.Info.DirectoryPath + "\Temp\opciones_" + base_tipo + ".xml")
            ' get a WebResponse object for the request.
            Using fileResponse As WebResponse = fileRequest.GetResponse
                ' create a stream to receive the file, this stream is dynamically handled
                ' by the WebResponse object, so we do not need to know the exact 
                ' content-length of the file.
                Using responseStream As Stream = fileResponse.GetResponseStream
                    laTabla = New DataSet
                    laTabla.ReadXml(responseStream)
                End Using
            End Using

        Catch ex As Exception
            ' Exit Sub follows so the views below never run without a table.
            Me.Close()
            frmMain.Cursor = Cursors.Default
            frmMain.txtInfo.Text = ""
            frmMain.DesactivarBarraProgreso()
            AddLog("frmOptionsAuto.CargarTablaOpciones: " + ex.Message)
            MessageBox.Show("Error de conexión con el servidor (BASETIPO.xml)")
            Exit Sub
        End Try

        Dim vista As DataView
        ' The Label row for a code supplies the group caption; the other rows with the same code
        ' are the options.
        vista = New DataView(laTabla.Tables(base_tipo), "[codigo]='" + base_tipo + "' AND [destino]='Label'", "destino", DataViewRowState.Added)

        gbOpciones.Text = vista.Item(0)("texto").ToString
        tsOpciones1.Items.Clear()
        tsOpciones2.Items.Clear()
        vista = New DataView(laTabla.Tables(base_tipo), "[codigo]='" + base_tipo + "' AND [destino]<>'Label'", "destino", DataViewRowState.Added)
        For i As Integer = 0 To vista.Count - 1
            Dim newbtn As New ToolStripButton
            newbtn.Text = vista(i)("texto").ToString
            newbtn.Tag = vista(i)("destino").ToString
            newbtn.Font = laFuente
            newbtn.TextAlign = ContentAlignment.MiddleLeft
            newbtn.DisplayStyle = ToolStripItemDisplayStyle.Text
            ' Disabled options are those the on-screen note calls not developed.
            newbtn.Enabled = vista(i)("activado")
            newbtn.AutoSize = False
            newbtn.Width = 320
            newbtn.Height = 20
            ' The first 8 options go to the left strip and the rest to the right one. With 11
            ' rows, 8 go left and 3 go right.
            If i < 8 Then
                tsOpciones1.Items.Add(newbtn)
            Else
                tsOpciones2.Items.Add(newbtn)
            End If
        Next
    End Sub

    Private Sub tsOpciones1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsOpciones1.ItemClicked
        nombre_opcion = e.ClickedItem.Text
        opciones(opcion) = e.ClickedItem.Tag
        Siguiente()
    End Sub

    Private Sub tsOpciones2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsOpciones2.ItemClicked
        nombre_opcion = e.ClickedItem.Text
        opciones(opcion) = e.ClickedItem.Tag
        Siguiente()
    End Sub

    Private Sub Siguiente()

        Dim laFuente As Font = New Font("Tahoma", 8, FontStyle.Bold)
        ' Blocks clicks while the buttons are rebuilt. It is re-enabled when another level
        ' follows, and just before the form closes.
        Me.Enabled = False
        ' The same text goes to the list and to OPCION n in the XML.
        Dim texto As String = gbOpciones.Text + " : " + nombre_opcion
        lbOpciones.Items.Add(texto)
        SetValueXML(opciones_auto, "/OPCIONES/OPCION " & opcion & "/", texto)
        frmMain.Cursor = Cursors.WaitCursor
        ' For example, base_tipo "B" with picks "1" then "3" gives "13", and the next rows are
        ' looked up under "B13".
        codigo_opciones = codigo_opciones + opciones(opcion)

        Dim fileRequest As WebRequest = _
            HttpWebRequest.Create(My.Application.Info.DirectoryPath + "\Temp\opciones_" + base_tipo + ".xml")
        ' get a WebResponse object for the request.
        Dim laTabla As DataSet = New DataSet
        Using fileResponse As WebResponse = fileRequest.GetResponse
            ' create a stream to receive the file, this stream is dynamically handled
            ' by the WebResponse object, so we do not need to know the exact 
            ' content-length of the file.
            Using responseStream As Stream = fileResponse.GetResponseStream
                laTabla.ReadXml(responseStream)
            End Using
        End Using

        Dim vista As DataView
        vista = New DataView(laTabla.Tables(base_tipo), "[codigo]='" + base_tipo + codigo_opciones + "' AND [destino]='Label'", "destino", DataViewRowState.Added)

        ' Having no Label row for the accumulated code means the path is complete. With
        ' codigo_indice "X", base_tipo "B" and code "13", ruta_tipo becomes "X/B/B-13.tdb".
        If vista.Count = 0 Then
            total_opciones = opcion
            frmMain.Cursor = Cursors.Default
            ' Mono ignores Close on a disabled form (Windows closes it).
            Me.Enabled = True
            Me.Close()
            ruta_tipo = codigo_indice + "/" + base_tipo + "/" + base_tipo + "-" + codigo_opciones + ".tdb"
            ' H03 opens a different detail screen.
            If base_tipo = "H03" Then
                frmSupsAuto.Show()
            Else
                frmDetailsAuto.Show()
            End If
        Else
            ' opcion only advances when another level exists, so total_opciones equals the number
            ' of choices made.
            opcion += 1
            ' contruir de nuevo las opciones:
            gbOpciones.Text = vista.Item(0)("texto").ToString
            vista = New DataView(laTabla.Tables(base_tipo), "[codigo]='" + base_tipo + codigo_opciones + "' AND [destino]<>'Label'", "destino", DataViewRowState.Added)
            tsOpciones1.Items.Clear()
            tsOpciones2.Items.Clear()
            For i As Integer = 0 To vista.Count - 1
                Dim newbtn As New ToolStripButton
                newbtn.Text = vista(i)("texto").ToString
                newbtn.Tag = vista(i)("destino")
                newbtn.Font = laFuente
                newbtn.TextAlign = ContentAlignment.MiddleLeft
                newbtn.DisplayStyle = ToolStripItemDisplayStyle.Text
                newbtn.Enabled = vista(i)("activado")
                newbtn.AutoSize = False
                newbtn.Width = 320
                newbtn.Height = 20
                If i < 8 Then
                    tsOpciones1.Items.Add(newbtn)
                Else
                    tsOpciones2.Items.Add(newbtn)
                End If
            Next
            frmMain.Cursor = Cursors.Default
            Me.Enabled = True
        End If
    End Sub

    Private Sub tsbCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
