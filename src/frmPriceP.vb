Imports System.Data.OleDb

''' <summary>
''' Parametric price: the user picks one option per parameter (%A..%D of table Variables, or the
''' parameters of the base's DLL when OtrosDatos descripParamDLL names one); the price is worked
''' out through modExpressions / the DLL and the instance (first six characters of the code plus
''' one letter per option) is created in the budget or base the concept comes from.
''' </summary>
Public Class frmPriceP
    ''' <summary>
    ''' Budget or base the concept comes from. Every Variables query, the DLL lookup and the
    ''' instance creation go through it, so CargarPrecio must set it before any other member runs.
    ''' </summary>
    Private pmt_origen As clsPMTv8
    ''' <summary>
    ''' Id of the parametric concept. It filters the Variables queries and is passed to
    ''' ExisteVariable and ValorParametroDecimal.
    ''' </summary>
    Private id_referencia As Long
    ''' <summary>
    ''' Code of the parametric concept. Its first six characters become the instance code's prefix,
    ''' so a code shorter than 6 stops both the price display and Aceptar.
    ''' </summary>
    Private referencia As String = ""
    ''' <summary>
    ''' True only when descripParamDLL is set and OpenDLL returned True. It makes loading, pricing
    ''' and generation use the BDC_* functions instead of table Variables, and makes FormClosed call
    ''' CloseDLL.
    ''' </summary>
    Private usar_dll As Boolean = False
    ''' <summary>
    ''' Set while the combos are being filled. Setting SelectedIndex raises cb_SelectedIndexChanged,
    ''' which would otherwise price a half-built selection.
    ''' </summary>
    Private cargando As Boolean = False
    ' Option codes behind each combo's items.
    Private codigos(3) As List(Of String)

    ''' <summary>
    ''' Builds a new array on each call. Index p pairs the combo with codigos(p), with
    ''' Etiquetas()(p) and with the letter Chr(Asc("A") + p).
    ''' </summary>
    Private Function Combos() As ComboBox()
        Return New ComboBox() {cbA, cbB, cbC, cbD}
    End Function

    Private Function Etiquetas() As Label()
        Return New Label() {lblA, lblB, lblC, lblD}
    End Function

    ''' <summary>
    ''' Must run before the form is used. It clears all four combos, refills each from the DLL or
    ''' from variables %A..%D, then prices the first options once. Any exception is logged and the
    ''' form closes.
    ''' </summary>
    Public Sub CargarPrecio(ByVal id_concepto As Long, ByVal pmt_origen As clsPMTv8)
        Try
            cargando = True
            Me.pmt_origen = pmt_origen
            id_referencia = id_concepto
            Dim c As clsConcepto = pmt_origen.Concepto(id_concepto)
            referencia = c.GetDataCodigo
            lblConcepto.Text = referencia & "  " & c.GetDataTextoCorto
            usar_dll = False
            ' If descripParamDLL is set but OpenDLL fails, loading falls back to table Variables.
            If pmt_origen.GetOtrosDatos("descripParamDLL", "") <> "" Then usar_dll = OpenDLL(pmt_origen)

            For p As Integer = 0 To 3
                codigos(p) = New List(Of String)
                Combos()(p).Items.Clear()
                Etiquetas()(p).Text = ""
                Combos()(p).Visible = False
                ' p = 0 gives "A" and p = 3 gives "D". These letters name the variables %A..%D for
                ' the codes and $A..$D for the labels.
                Dim letra As String = Chr(Asc("A") + p)
                If usar_dll Then
                    ' Parameters past the DLL's count stay hidden and unlabeled. Option o gets the
                    ' code Chr(Asc("a") + o), so the third option is "c".
                    If p < BDC_NumeroParametros(referencia) Then
                        Etiquetas()(p).Text = BDC_RotuloParametro(referencia, p)
                        For o As Integer = 0 To BDC_NumeroOpciones(referencia, p) - 1
                            codigos(p).Add(Chr(Asc("a") + o))
                            Combos()(p).Items.Add(BDC_RotuloOpcion(referencia, p, o))
                        Next
                    End If
                ElseIf pmt_origen.ExisteVariable(id_concepto, "%" & letra) Then
                    Etiquetas()(p).Text = TituloVariable("%" & letra)
                    Dim valores() As String = ValoresVariable("%" & letra)
                    ' The labels default to the codes. If the $ list is shorter, the rest show the
                    ' code: valores "1|2|3" with rotulos "S|L" gives the items S, L, 3.
                    Dim rotulos() As String = valores
                    If pmt_origen.ExisteVariable(id_concepto, "$" & letra) Then rotulos = ValoresVariable("$" & letra)
                    For o As Integer = 0 To valores.Length - 1
                        ' codigos(p) keeps the code at the same index as the combo item, which is
                        ' how Parametros maps a selection back to its code.
                        codigos(p).Add(valores(o))
                        If o < rotulos.Length Then Combos()(p).Items.Add(rotulos(o)) Else Combos()(p).Items.Add(valores(o))
                    Next
                End If
                ' Only combos with options become visible. Hidden ones add nothing to Parametros,
                ' so the instance code is as long as the number of parameters in use.
                If Combos()(p).Items.Count > 0 Then
                    Combos()(p).Visible = True
                    Combos()(p).SelectedIndex = 0
                End If
            Next
            ' Cleared before MostrarPrecio, which exits at once while cargando is True.
            cargando = False
            MostrarPrecio()
        Catch ex As Exception
            cargando = False
            AddLog("frmPriceP.CargarPrecio: " & ex.Message)
            MessageBox.Show("No se pudo cargar el precio paramétrico. Consulte al servicio técnico.")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Splits the stored valores on "|". A value such as "a|b|" yields three entries, the last one
    ''' empty.
    ''' </summary>
    Private Function ValoresVariable(ByVal nombre As String) As String()
        Dim cmd As New OleDbCommand("SELECT valores FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?", pmt_origen.cnn)
        cmd.Parameters.AddWithValue("@nombre", nombre)
        Return cmd.ExecuteScalar().ToString.Split("|".ToCharArray)
    End Function

    ''' <summary>
    ''' An empty titulo falls back to the variable's own name, such as "%B".
    ''' </summary>
    Private Function TituloVariable(ByVal nombre As String) As String
        Dim cmd As New OleDbCommand("SELECT titulo FROM Variables WHERE [id_concepto]=" & id_referencia & " AND [nombre]=?", pmt_origen.cnn)
        cmd.Parameters.AddWithValue("@nombre", nombre)
        Dim t As String = cmd.ExecuteScalar().ToString
        If t = "" Then t = nombre
        Return t
    End Function

    ''' <summary>One option code per parameter shown, in order.</summary>
    Public Function Parametros() As String
        Dim s As String = ""
        For p As Integer = 0 To 3
            ' Appends the selected code of each visible combo in order. With %A on "2", %B hidden
            ' and %C on "x", the result is "2x".
            If Combos()(p).Visible And Combos()(p).SelectedIndex >= 0 Then s &= codigos(p)(Combos()(p).SelectedIndex)
        Next
        Return s
    End Function

    Private Function CodigoInstancia() As String
        ' With referencia "ABC123XY" and Parametros "ab", this gives "ABC123ab": characters after
        ' the sixth are dropped. Callers check the length first.
        Return referencia.Substring(0, 6) & Parametros()
    End Function

    Private Sub MostrarPrecio()
        Try
            If cargando Then Exit Sub
            If referencia.Length < 6 Then
                lblPrecio.Text = ""
                Exit Sub
            End If
            Dim precio As Decimal
            ' In DLL mode the combination is validated before it is priced. Otherwise, if variable
            ' PRECIO exists, its expression is evaluated with the parameter string. In the
            ' remaining case only the code can be shown.
            If usar_dll Then
                If Not BDC_EsValidaOpcion(CodigoInstancia) Then
                    lblPrecio.Text = "Combinación no válida"
                    Exit Sub
                End If
                precio = BDC_Precio(CodigoInstancia)
            ElseIf pmt_origen.ExisteVariable(id_referencia, "PRECIO") Then
                ' error_en_expresion is a shared flag set during evaluation. Clearing it first
                ' keeps an earlier failure from marking this combination invalid.
                error_en_expresion = False
                precio = pmt_origen.ValorParametroDecimal(id_referencia, "PRECIO", Parametros(), 1)
                If error_en_expresion Then
                    lblPrecio.Text = "Combinación no válida"
                    Exit Sub
                End If
            Else
                ' A decomposed parametric gets its price when the instance is built.
                lblPrecio.Text = "Código: " & CodigoInstancia()
                Exit Sub
            End If
            ' The price is rounded to decDUO decimals for display only. A failure here is just
            ' logged, and the label keeps its previous text.
            lblPrecio.Text = "Código: " & CodigoInstancia() & "    Precio: " & RoundDec(precio, decDUO).ToString
        Catch ex As Exception
            AddLog("frmPriceP.MostrarPrecio: " & ex.Message)
        End Try
    End Sub

    Private Sub cb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbA.SelectedIndexChanged, cbB.SelectedIndexChanged, cbC.SelectedIndexChanged, cbD.SelectedIndexChanged
        MostrarPrecio()
    End Sub

    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        Me.Close()
    End Sub

    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        Try
            If referencia.Length < 6 Then
                MessageBox.Show("El código del precio paramétrico debe tener al menos 6 caracteres.", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The instance is generated first, so SetCodigoHijo below points the line at a concept
            ' that already exists.
            Dim clave As String = GenerarInstancia()
            ' A parametric line of the open budget is pointed at the instance.
            If pmt_origen Is pmt AndAlso isOpen("frmGrid1") AndAlso frmGrid1.id_linea_actual > 0 Then
                If pmt.Partida(frmGrid1.id_linea_actual).GetDataLong("hijo") = id_referencia Then
                    NuevoCambio("frmGrid1")
                    pmt.SetCodigoHijo(frmGrid1.id_linea_actual, referencia, clave)
                    pmt.ActualizarPresupuesto()
                    ' The view is redrawn at the same row and column, so the grid cursor stays
                    ' where it was.
                    frmGrid1.ActualizarVista(frmGrid1.FlexGrid.Row, frmGrid1.FlexGrid.Col)
                End If
            Else
                MessageBox.Show("Se ha generado el precio " & clave & ".", "NORNEDOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Me.Close()
        Catch ex As Exception
            frmMain.Cursor = Cursors.Default
            AddLog("frmPriceP.btAceptar_Click: " & ex.Message)
            MessageBox.Show("Error realizando la operación. Consulte al servicio técnico.")
        End Try
    End Sub

    ''' <summary>Creates the instance of the chosen options (once) and returns its code.</summary>
    Public Function GenerarInstancia() As String
        Dim clave As String = CodigoInstancia()
        ' Generation is skipped when an instance with this code already exists, so choosing the
        ' same options again reuses it.
        If Not pmt_origen.ExisteConcepto(clave) Then
            frmMain.Cursor = Cursors.WaitCursor
            If usar_dll Then
                pmt_origen.GenerarInstanciaPrecioParametricoDLL(referencia, Parametros())
            Else
                pmt_origen.GenerarInstanciaPrecioParametrico(referencia, Parametros())
            End If
            ' If generation throws, the cursor stays as a wait cursor; btAceptar_Click's handler
            ' resets it.
            frmMain.Cursor = Cursors.Default
        End If
        Return clave
    End Function

    Private Sub frmPriceP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Pairs with the OpenDLL in CargarPrecio.
        If usar_dll Then CloseDLL()
    End Sub
End Class
