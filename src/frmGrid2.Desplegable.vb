' Drives the code-entry dropdown for the grid editor. RellenarLista fills lbPredict from the
' editor text, with either the children of an existing chapter concept or up to 500 concepts whose
' code starts with that text, and ActualizarDesplegable sizes Panel1 to the list and places it
' under the cell editor. tmrPredict_Tick then applies the choice: a chosen chapter is written back
' into the editor and the list is rebuilt to drill into it, while any other code, or the typed
' cell text, goes through NuevoCambio and then ActualizarCampo. Each step reads from pmt when
' db_pmt.rutaOriginal equals null_pmt.rutaOriginal, and from db_pmt otherwise.
Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb

Partial Public Class frmGrid2
    Inherits System.Windows.Forms.Form

    ' conserva la celda que esta siendo editada en cada momento


#Region "Gestion de los precios"


#Region "Mediciones"



#End Region



#End Region


#Region "Captura de teclas"


    ' inserta un concepto en una celda cuando se pulsa intro sobre un desplegable
    Private Sub tmrPredict_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPredict.Tick
        Try
            Dim txtInput As String
            Dim item As String
            Dim codigo As String
            Dim texto As String


            ' Disabling the timer first makes each tick a one-shot, so the insertion runs once per
            ' timer start even when an exception follows.
            tmrPredict.Enabled = False


            ' The flag is cleared before acting, so a later tick takes the typed-text path unless
            ' something sets the flag again.
            If seleccionando_codigo Then

                ' trabajan con codigos de conceptos
                seleccionando_codigo = False

                ' asigna el codigo recibido al campo posterior
                item = lbPredict.SelectedItem.ToString()
                ' RellenarLista always puts two spaces after the padded code, so the text before
                ' the first space is the code; "E01" padded to ten characters plus "  Muro..."
                ' gives "E01".
                codigo = item.Substring(0, item.IndexOf(" "))

                ' The same test as in RellenarLista chooses the concept source, so the code is
                ' resolved where the list was read from.
                If ( db_pmt.rutaOriginal = null_pmt.rutaOriginal ) Then
                    If pmt.Concepto(codigo).esCapitulo Then

                        ' For a chapter, the editor is reopened with its code and the caret sent
                        ' to the end, and the list is rebuilt with the chapter's children, so the
                        ' user drills down instead of placing the chapter.
                        FlexGrid.StartEditing()
                        FlexGrid.Editor.Text = codigo
                        SendKeys.Send("{End}")
                        Call ActualizarDesplegable()
                    Else
                        ' NuevoCambio is called before ActualizarCampo, in every path that writes
                        ' the cell.
                        Call NuevoCambio("frmGrid2")
                        Call ActualizarCampo(codigo)
                    End If

                Else
                    ' Same handling as the pmt branch, resolved against db_pmt.
                    If db_pmt.Concepto(codigo).esCapitulo Then

                        FlexGrid.StartEditing()
                        FlexGrid.Editor.Text = codigo
                        SendKeys.Send("{End}")
                        Call ActualizarDesplegable()
                    Else
                        Call NuevoCambio("frmGrid2")
                        Call ActualizarCampo(codigo)
                    End If

                End If

            Else

                ' por ahora trabaja con la columna contenida en la colbf que corresponde al codigo
                texto = FlexGrid.Cols(col_actual).Name
                ' The displayed text is used, not the raw cell value.
                txtInput = FlexGrid.GetDataDisplay(row_actual, col_actual)


                ' Text equal to texto_anterior means nothing changed, so no change is recorded and
                ' the field is not rewritten.
                If txtInput = texto_anterior Then Exit Sub

                Call NuevoCambio("frmGrid2")


                Call ActualizarCampo(txtInput)

            End If


        Catch ex As Exception

            ' Any failure is logged and reported, including a missing selection (SelectedItem is
            ' Nothing) or an item with no space, where IndexOf returns -1 and Substring throws.
            AddLog("frmGrid2.tmrPredict_Tick: " + ex.Message)
            MessageBox.Show("Error insertando el concepto. Consulte al servicio técnico.")

        End Try

    End Sub


#End Region

#Region "Desplegables"


    ' actualiza la posicion del desplegable de entrada de codigos
    Private Sub ActualizarDesplegable()
        Dim x As Integer
        Dim y As Integer

        lbPredict.BackColor = Color.White

        ' rellena el desplegable
        Call RellenarLista()

        ' no sera necesario actualizarlo si no hay ningun elemento que mostrar
        If Me.lbPredict.Items.Count > 0 Then

            ' si solo hay una opcion, al dar intro metera directamente ese codigo. No es necesario que se vea el desplegable
            If lbPredict.Items.Count = 1 Then
                ' One item is sized to a single row.
                Me.lbPredict.Height = 19
            Else

                ' altura del desplegable
                If lbPredict.Items.Count > 15 Then
                    ' From 16 items upward the height is fixed and the ListBox scrolls.
                    Me.lbPredict.Height = 244 ' 15 elementos
                Else
                    ' Each row is 16 pixels plus 2 for the border: 4 items give 66, and 15 give
                    ' 242.
                    Me.lbPredict.Height = 2 + 16 * lbPredict.Items.Count
                End If

            End If

            ' The panel hosting the list follows its height.
            Me.Panel1.Height = Me.lbPredict.Height


            ' localizacion del desplegable
            x = FlexGrid.Editor.Location.X
            ' The panel is placed directly under the cell editor, aligned to its left edge.
            y = FlexGrid.Editor.Location.Y + FlexGrid.Editor.Height
            Me.Panel1.Location = New Point(x, y)


            Me.Panel1.Visible = True
            ' BringToFront keeps the panel above the grid.
            Me.Panel1.BringToFront()

        Else
            ' An empty list hides the panel; this also happens when the text is an existing
            ' concept that is not a chapter.
            Me.Panel1.Visible = False
        End If

    End Sub

    Private Sub RellenarLista()
        Dim id_hijo As Long
        Dim precio As Decimal
        Dim cmd As OleDbCommand
        Dim sql As String
        Dim data_view As DataView
        Dim cn As OleDbDataAdapter
        Dim DS As DataSet
        Dim regConcepto, regHijo As clsConcepto

        Dim desc As clsDescomposicion
        Dim i As Integer
        Dim codigo As String
        Dim textocorto As String
        Dim unidades As String
        Dim precioHijo As String

        ' The editor text is the search key, so this must run while the grid editor is active.
        Dim txtInput As String = (FlexGrid.Editor.Text)

        lbPredict.ForeColor = Color.Black
        ' Clearing first means that if no branch adds rows, the list stays empty and
        ' ActualizarDesplegable hides it.
        lbPredict.Items.Clear()

        ' rellena la lista con los elementos de la empresa de trabajo
        If db_pmt.rutaOriginal = null_pmt.rutaOriginal Then

            If pmt.ExisteConcepto(txtInput) Then

                regConcepto = pmt.Concepto(txtInput)

                ' si el concepto existe y es capitulo
                If regConcepto.esCapitulo Then

                    desc = regConcepto.Descomposicion

                    ' Children come from the rows of the chapter's decomposition view, whose hijo
                    ' column holds the child id.
                    For i = 0 To desc.numeroHijos - 1

                        id_hijo = desc.data_view(i)("hijo")
                        regHijo = pmt.Concepto(id_hijo)

                        ' inserta todos los hijos del capitulo
                        codigo = regHijo.GetDataCodigo.PadRight(10)
                        ' Fixed widths line up the columns: code 10, units 3, short text 46.
                        ' Chapter children omit units and price.
                        textocorto = regHijo.GetDataTextoCorto.PadRight(46)
                        unidades = regHijo.GetDataUnidades.PadRight(3)

                        If regHijo.esCapitulo Then
                            lbPredict.Items.Add(codigo + "  " + textocorto)

                        Else

                            precio = regHijo.GetDataPrecio
                            ' The price is formatted with Format2D and right-aligned in 15
                            ' characters.
                            precioHijo = Format2D(precio.ToString).PadLeft(15)
                            lbPredict.Items.Add(codigo + "  " + unidades + " " + textocorto + "  " + precioHijo)
                        End If
                    Next

                End If

            Else

                ' si no existe el concepto, busca todos los conceptos que lleven ese codigo como principio
                sql = "SELECT TOP 500 codigo, textocorto, precio FROM Conceptos WHERE [codigo] LIKE ? ORDER BY LEN(codigo), codigo"
                ' The positional ? is bound to txtInput & "%", so "E0" matches "E0", "E01" and so
                ' on; ordering by LEN puts the shortest codes first, capped at 500.
                cmd = New OleDbCommand(sql, pmt.cnn)
                cmd.Parameters.AddWithValue("@codigo", txtInput & "%")

                cn = New OleDbDataAdapter(cmd)
                DS = New DataSet()

                ' The adapter fills a fresh DataSet table named Conceptos on each call.
                cn.Fill(DS, "Conceptos")
                data_view = New DataView(DS.Tables("Conceptos"))

                If data_view.Count > 0 Then
                    lbPredict.Items.Clear()
                End If

                For i = 0 To data_view.Count - 1

                    codigo = data_view(i)("codigo").ToString.PadRight(10)
                    textocorto = data_view(i)("textocorto").ToString.PadRight(46)

                    ' When TInt of the price gives 0, the row is shown without a price column.
                    If TInt(data_view(i)("precio").ToString) = 0 Then
                        lbPredict.Items.Add(codigo + "  " + textocorto)

                    Else

                        precioHijo = Format2D(data_view(i)("precio").ToString).PadLeft(15)
                        lbPredict.Items.Add(codigo + "  " + textocorto + "  " + precioHijo)
                    End If
                Next

            End If

        Else

            ' Mirrors the pmt branch above against db_pmt.
            If db_pmt.ExisteConcepto(txtInput) Then

                regConcepto = db_pmt.Concepto(txtInput)

                ' si el concepto existe y es capitulo
                If regConcepto.esCapitulo Then

                    desc = regConcepto.Descomposicion

                    For i = 0 To desc.numeroHijos - 1

                        id_hijo = desc.data_view(i)("hijo")
                        regHijo = db_pmt.Concepto(id_hijo)

                        ' inserta todos los hijos del capitulo
                        codigo = regHijo.GetDataCodigo.PadRight(10)
                        textocorto = regHijo.GetDataTextoCorto.PadRight(46)
                        unidades = regHijo.GetDataUnidades.PadRight(3)

                        If regHijo.esCapitulo Then
                            lbPredict.Items.Add(codigo + "  " + textocorto)
                        Else

                            precio = regHijo.GetDataPrecio
                            precioHijo = Format2D(precio.ToString).PadLeft(15)
                            lbPredict.Items.Add(codigo + "  " + unidades + " " + textocorto + "  " + precioHijo)
                        End If

                    Next

                End If

            Else

                ' si no existe el concepto, busca todos los conceptos que lleven ese codigo como principio
                sql = "SELECT TOP 500 codigo, textocorto, precio FROM Conceptos WHERE [codigo] LIKE ? ORDER BY LEN(codigo), codigo"
                ' Same prefix query, run on the db_pmt connection.
                cmd = New OleDbCommand(sql, db_pmt.cnn)
                cmd.Parameters.AddWithValue("@codigo", txtInput & "%")

                cn = New OleDbDataAdapter(cmd)
                DS = New DataSet()

                cn.Fill(DS, "Conceptos")
                data_view = New DataView(DS.Tables("Conceptos"))

                If data_view.Count > 0 Then
                    lbPredict.Items.Clear()
                End If

                For i = 0 To data_view.Count - 1

                    codigo = data_view(i)("codigo").ToString.PadRight(10)
                    textocorto = data_view(i)("textocorto").ToString.PadRight(46)

                    ' Same zero-price rule as the pmt branch.
                    If TInt(data_view(i)("precio").ToString) = 0 Then
                        lbPredict.Items.Add(codigo + "  " + textocorto)

                    Else

                        precioHijo = Format2D(data_view(i)("precio").ToString).PadLeft(15)
                        lbPredict.Items.Add(codigo + "  " + textocorto + "  " + precioHijo)
                    End If
                Next

            End If
        End If


    End Sub


#End Region




End Class
