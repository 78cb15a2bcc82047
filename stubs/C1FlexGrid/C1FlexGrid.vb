' Stands in for ComponentOne's C1FlexGrid control (C1.Win.C1FlexGrid.C1FlexGrid), the grid of every
' BrateTo window with a grid (frmGrid1/2/M/C, frmSpecialView, frmTimePlanning, frmHitos,
' frmIncidencias, frmQuestionsAuto). Written from those callers: a Windows Forms control that keeps
' rows and columns of cells, paints them with GDI+ (heading rows and columns, merged headings, cell
' styles, selection, cursor), scrolls with two scroll bars, moves with the mouse and the keyboard,
' and edits a cell in place with a TextBox, raising the events the forms handle.
'
' ColumnInfo (the column set the designers read from their .resx) is this text:
'   entry|entry|...            one entry per column, column 0 first (column 0 is the heading column)
'   entry = name;caption;width;datatype;format;allowediting;visible
'     name          the column name the code looks up (Cols("name")); may be empty
'     caption       text of heading row 0 over the column; "\n" stands for a line break
'     width         pixels; empty = Cols.DefaultSize
'     datatype      String, Integer, Long, Decimal, Double, Date or Boolean; empty = values kept as given
'     format        .NET format of the shown text ("N2", "0%", "d"); empty = plain ToString
'     allowediting  True/False, empty = True
'     visible       True/False, empty = True
'   Missing trailing fields take their defaults; spaces and line breaks around entries are ignored.
' StyleInfo (the named cell styles) is this text:
'   style|style|...   style = Name[:BasedOn]{key=value;key=value...}
'   keys: BackColor, ForeColor (a color name or #RRGGBB), Font (family,size[,Bold][,Italic]),
'   TextAlign (a TextAlignEnum name), WordWrap (True/False), BorderColor.
'   A built-in style (Normal, Fixed, Focus, ...) takes the values; another name is added, based on
'   BasedOn (Normal if none).

Namespace Global.C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

#Region "Eventos"
        Public Event BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event StartEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event LeaveEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event KeyDownEdit(ByVal sender As Object, ByVal e As KeyEditEventArgs)
        Public Event KeyUpEdit(ByVal sender As Object, ByVal e As KeyEditEventArgs)
        Public Event BeforeRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event RowColChange(ByVal sender As Object, ByVal e As EventArgs)
        Public Event BeforeSelChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        Public Event BeforeResizeColumn(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event AfterResizeColumn(ByVal sender As Object, ByVal e As RowColEventArgs)
        Public Event BeforeDragColumn(ByVal sender As Object, ByVal e As DragRowColEventArgs)
        Public Event MouseHoverCell(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Estado"
        Private _rows As RowCollection
        Private _cols As ColumnCollection
        Private _styles As CellStyleCollection
        Private _row As Integer = -1
        Private _col As Integer = -1
        Private _rowSel As Integer = -1
        Private _colSel As Integer = -1
        Private _topRow As Integer = 0
        Private _leftCol As Integer = 0
        Private _mouseRow As Integer = -1
        Private _mouseCol As Integer = -1
        Private _columnInfo As String = ""
        Private _styleInfo As String = ""
        Private _scrollBars As ScrollBars = ScrollBars.Both
        Private WithEvents _vScroll As New VScrollBar
        Private WithEvents _hScroll As New HScrollBar
        Private WithEvents _editor As EditorCelda
        Private _editando As Boolean
        Private _filaEdicion, _colEdicion As Integer
        Private _terminando As Boolean
        Private _ajustandoBarras As Boolean
        ' Mouse: column being resized, column header being dragged, selection being extended.
        Private _colRedimension As Integer = -1
        Private _xRedimension, _anchoRedimension As Integer
        Private _colArrastre As Integer = -1
        Private _seleccionando As Boolean

        Private _allowEditing As Boolean = True
        Private _allowMerging As AllowMergingEnum = AllowMergingEnum.None
        Private _allowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Private _selectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Private _keyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Private _keyActionTab As KeyActionEnum = KeyActionEnum.MoveAcross
        Private _focusRect As FocusRectEnum = FocusRectEnum.Inset
#End Region

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                     ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            _styles = New CellStyleCollection(Me)
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _rows.Count = 1
            _cols.Count = 1
            BackColor = SystemColors.Window
            ForeColor = SystemColors.WindowText
            _vScroll.Visible = False
            _hScroll.Visible = False
            _editor = New EditorCelda
            _editor.Visible = False
            _editor.BorderStyle = BorderStyle.FixedSingle
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
            Controls.Add(_editor)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            CambioDisposicion()
        End Sub

#Region "Propiedades de la rejilla"
        Public ReadOnly Property Rows() As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        Public ReadOnly Property Styles() As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return _allowEditing
            End Get
            Set(ByVal value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property AllowMerging() As AllowMergingEnum
            Get
                Return _allowMerging
            End Get
            Set(ByVal value As AllowMergingEnum)
                _allowMerging = value
                Invalidate()
            End Set
        End Property

        Public Property AllowResizing() As AllowResizingEnum
            Get
                Return _allowResizing
            End Get
            Set(ByVal value As AllowResizingEnum)
                _allowResizing = value
            End Set
        End Property

        Public Property SelectionMode() As SelectionModeEnum
            Get
                Return _selectionMode
            End Get
            Set(ByVal value As SelectionModeEnum)
                _selectionMode = value
                Invalidate()
            End Set
        End Property

        Public Property KeyActionEnter() As KeyActionEnum
            Get
                Return _keyActionEnter
            End Get
            Set(ByVal value As KeyActionEnum)
                _keyActionEnter = value
            End Set
        End Property

        Public Property KeyActionTab() As KeyActionEnum
            Get
                Return _keyActionTab
            End Get
            Set(ByVal value As KeyActionEnum)
                _keyActionTab = value
            End Set
        End Property

        Public Property FocusRect() As FocusRectEnum
            Get
                Return _focusRect
            End Get
            Set(ByVal value As FocusRectEnum)
                _focusRect = value
                Invalidate()
            End Set
        End Property

        ' Kept for the designers; the stand-in adds no rows by itself, does not sort, does not
        ' resize columns to their contents and has no cell labels or sort glyphs.
        Public Property AllowAddNew() As Boolean
        Public Property AllowSorting() As AllowSortingEnum
        Public Property AutoResize() As Boolean
        Public Property EditOptions() As EditFlags
        Public Property ShowCellLabels() As Boolean
        ''' <summary>
        ''' ShowCursor is kept but never read here, so no marker is drawn; in C1FlexGrid, True draws
        ''' a record-selector glyph in the fixed column beside the cursor row.
        ''' </summary>
        Public Property ShowCursor() As Boolean
        Public Property ShowSort() As Boolean

        Public Property ScrollBars() As ScrollBars
            Get
                Return _scrollBars
            End Get
            Set(ByVal value As ScrollBars)
                _scrollBars = value
                CambioDisposicion()
            End Set
        End Property

        ''' <summary>The scroll bars shown now (the contents are larger than the control).</summary>
        Public ReadOnly Property ScrollBarsVisible() As ScrollBars
            Get
                AjustarBarras()
                If _vScroll.Visible AndAlso _hScroll.Visible Then Return ScrollBars.Both
                If _vScroll.Visible Then Return ScrollBars.Vertical
                If _hScroll.Visible Then Return ScrollBars.Horizontal
                Return ScrollBars.None
            End Get
        End Property

        ''' <summary>The column set, in the text form described at the top of this file.</summary>
        Public Property ColumnInfo() As String
            Get
                Return _columnInfo
            End Get
            Set(ByVal value As String)
                _columnInfo = If(value, "")
                LeerColumnInfo(_columnInfo)
            End Set
        End Property

        ''' <summary>The named styles, in the text form described at the top of this file.</summary>
        Public Property StyleInfo() As String
            Get
                Return _styleInfo
            End Get
            Set(ByVal value As String)
                _styleInfo = If(value, "")
                LeerStyleInfo(_styleInfo)
            End Set
        End Property

        ''' <summary>The in-place editor while a cell is being edited, else Nothing.</summary>
        Public ReadOnly Property Editor() As Control
            Get
                If _editando Then Return _editor
                Return Nothing
            End Get
        End Property
#End Region

#Region "Cursor, selección y desplazamiento"
        Public Property Row() As Integer
            Get
                Return _row
            End Get
            Set(ByVal value As Integer)
                MoverCursor(value, _col, value, _col)
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return _col
            End Get
            Set(ByVal value As Integer)
                MoverCursor(_row, value, _row, value)
            End Set
        End Property

        ''' <summary>The selected block, from the cursor cell to the other end of the selection.</summary>
        Public ReadOnly Property Selection() As CellRange
            Get
                Return New CellRange(Me, _row, _col, _rowSel, _colSel)
            End Get
        End Property

        Public Overloads Sub [Select](ByVal row As Integer, ByVal col As Integer, ByVal show As Boolean)
            MoverCursor(row, col, row, col)
            If show Then ShowCell(row, col)
        End Sub

        ''' <summary>
        ''' Moves the cursor to (row, col) and the other end of the selection to (rowSel, colSel).
        ''' BeforeRowColChange and BeforeSelChange can refuse the move; RowColChange and
        ''' AfterRowColChange follow a change of the cursor cell. -1 leaves no cursor.
        ''' </summary>
        Private Sub MoverCursor(ByVal row As Integer, ByVal col As Integer, ByVal rowSel As Integer, ByVal colSel As Integer)
            If row < -1 OrElse row >= _rows.Count OrElse col < -1 OrElse col >= _cols.Count Then Exit Sub
            rowSel = Math.Max(-1, Math.Min(rowSel, _rows.Count - 1))
            colSel = Math.Max(-1, Math.Min(colSel, _cols.Count - 1))
            If _selectionMode = SelectionModeEnum.Cell Then rowSel = row : colSel = col
            If row = _row AndAlso col = _col AndAlso rowSel = _rowSel AndAlso colSel = _colSel Then Exit Sub
            If _editando Then FinishEditing()
            Dim nuevo As New CellRange(Me, row, col, rowSel, colSel)
            Dim cambiaCursor As Boolean = (row <> _row OrElse col <> _col)
            If cambiaCursor Then
                Dim e As New RangeEventArgs(New CellRange(Me, row, col, row, col))
                RaiseEvent BeforeRowColChange(Me, e)
                If e.Cancel Then Exit Sub
            End If
            Dim es As New RangeEventArgs(nuevo)
            RaiseEvent BeforeSelChange(Me, es)
            If es.Cancel Then Exit Sub
            _row = row : _col = col : _rowSel = rowSel : _colSel = colSel
            Invalidate()
            If cambiaCursor Then
                RaiseEvent RowColChange(Me, EventArgs.Empty)
                RaiseEvent AfterRowColChange(Me, New RangeEventArgs(nuevo))
            End If
        End Sub

        Public Property TopRow() As Integer
            Get
                AjustarBarras()
                Return _topRow
            End Get
            Set(ByVal value As Integer)
                PonerTopRow(value)
            End Set
        End Property

        Private Sub PonerTopRow(ByVal value As Integer)
            Dim maximo As Integer = Math.Max(_rows.Fixed, _rows.Count - 1)
            value = Math.Max(_rows.Fixed, Math.Min(value, maximo))
            If value <> _topRow Then
                If _editando Then FinishEditing()
                _topRow = value
                Invalidate()
                AjustarBarras()
            End If
        End Sub

        ''' <summary>The last row shown, even partly.</summary>
        Public ReadOnly Property BottomRow() As Integer
            Get
                AjustarBarras()
                Dim alto As Integer = AreaCeldas().Bottom
                Dim r As Integer = _topRow
                Dim y As Integer = AltoFijo()
                Do While r < _rows.Count - 1 AndAlso y + _rows(r).Height < alto
                    y += _rows(r).Height
                    r += 1
                Loop
                Return Math.Min(r, _rows.Count - 1)
            End Get
        End Property

        Public Property LeftCol() As Integer
            Get
                Return _leftCol
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(_cols.Fixed, Math.Min(value, Math.Max(_cols.Fixed, _cols.Count - 1)))
                If value <> _leftCol Then
                    If _editando Then FinishEditing()
                    _leftCol = value
                    Invalidate()
                    AjustarBarras()
                End If
            End Set
        End Property

        ''' <summary>The last column shown, even partly.</summary>
        Public ReadOnly Property RightCol() As Integer
            Get
                Dim ancho As Integer = AreaCeldas().Right
                Dim ultima As Integer = _leftCol
                For c As Integer = _leftCol To _cols.Count - 1
                    If XCol(c) >= ancho Then Exit For
                    If _cols(c).Visible Then ultima = c
                Next
                Return ultima
            End Get
        End Property

        ''' <summary>Scrolls so the cell is in view.</summary>
        Public Sub ShowCell(ByVal row As Integer, ByVal col As Integer)
            Dim area As Rectangle = AreaCeldas()
            If row >= _rows.Fixed AndAlso row < _rows.Count Then
                If row < _topRow Then
                    PonerTopRow(row)
                Else
                    Do While _topRow < row AndAlso YFila(row) + _rows(row).Height > area.Bottom
                        PonerTopRow(_topRow + 1)
                    Loop
                End If
            End If
            If col >= _cols.Fixed AndAlso col < _cols.Count Then
                If col < _leftCol Then
                    LeftCol = col
                Else
                    Do While _leftCol < col AndAlso XCol(col) + _cols(col).WidthDisplay > area.Right
                        Dim antes As Integer = _leftCol
                        LeftCol = _leftCol + 1
                        If _leftCol = antes Then Exit Do
                    Loop
                End If
            End If
        End Sub

        Public ReadOnly Property MouseRow() As Integer
            Get
                Return _mouseRow
            End Get
        End Property

        Public ReadOnly Property MouseCol() As Integer
            Get
                Return _mouseCol
            End Get
        End Property
#End Region

#Region "Datos"
        Private Function Columna(ByVal nombre As String) As Integer
            Dim c As Column = _cols(nombre)
            If c Is Nothing Then Throw New ArgumentException("Columna inexistente: " & nombre)
            Return c.Index
        End Function

        Public Function GetData(ByVal row As Integer, ByVal col As Integer) As Object
            Dim v As Object = Nothing
            _rows(row).datos.TryGetValue(_cols(col), v)
            Return v
        End Function

        Public Function GetData(ByVal row As Integer, ByVal colName As String) As Object
            Return GetData(row, Columna(colName))
        End Function

        ''' <summary>
        ''' Stores a value, turned into the column's DataType when it has one (text that does not
        ''' convert is kept as text; empty text and DBNull leave the cell empty).
        ''' </summary>
        Public Function SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object) As Boolean
            Dim fila As Row = _rows(row)
            Dim columna As Column = _cols(col)
            Dim ok As Boolean = True
            If value Is DBNull.Value Then value = Nothing
            If value IsNot Nothing AndAlso columna.DataType IsNot Nothing AndAlso row >= _rows.Fixed Then
                If TypeOf value Is String AndAlso CStr(value) = "" AndAlso columna.DataType IsNot GetType(String) Then
                    value = Nothing
                ElseIf Not columna.DataType.IsInstanceOfType(value) Then
                    Try
                        value = Convert.ChangeType(value, columna.DataType)
                    Catch ex As Exception
                        ok = False
                    End Try
                End If
            End If
            If value Is Nothing Then
                fila.datos.Remove(columna)
            Else
                fila.datos(columna) = value
            End If
            Invalidate()
            Return ok
        End Function

        Public Function SetData(ByVal row As Integer, ByVal colName As String, ByVal value As Object) As Boolean
            Return SetData(row, Columna(colName), value)
        End Function

        ''' <summary>The cell's text as shown: the value in the column's Format ("" when empty).</summary>
        Public Function GetDataDisplay(ByVal row As Integer, ByVal col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing Then
                If row = 0 AndAlso _rows.Fixed > 0 Then Return _cols(col).Caption
                Return ""
            End If
            Dim formato As String = _cols(col).Format
            If row >= _rows.Fixed AndAlso formato <> "" AndAlso TypeOf v Is IFormattable Then
                Try
                    Return DirectCast(v, IFormattable).ToString(formato, Nothing)
                Catch ex As FormatException
                End Try
            End If
            If TypeOf v Is Date AndAlso CDate(v).TimeOfDay = TimeSpan.Zero Then Return CDate(v).ToShortDateString()
            ' A Boolean cell is painted here as its text. C1FlexGrid shows Boolean columns as
            ' check boxes by default.
            Return v.ToString()
        End Function

        Public Function GetDataDisplay(ByVal row As Integer, ByVal colName As String) As String
            Return GetDataDisplay(row, Columna(colName))
        End Function

        Public Function GetCellRange(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function
#End Region

#Region "Estilos de celda"
        Public Sub SetCellStyle(ByVal row As Integer, ByVal col As Integer, ByVal style As CellStyle)
            If style Is Nothing Then
                _rows(row).estilos.Remove(_cols(col))
            Else
                _rows(row).estilos(_cols(col)) = style
            End If
            Invalidate()
        End Sub

        ''' <summary>A name the grid has no style for gets a plain style of that name (based on Normal).</summary>
        Public Sub SetCellStyle(ByVal row As Integer, ByVal col As Integer, ByVal styleName As String)
            Dim s As CellStyle = _styles(styleName)
            If s Is Nothing Then s = _styles.Add(styleName, "Normal")
            SetCellStyle(row, col, s)
        End Sub

        ''' <summary>The cell's own style, Nothing when it has none.</summary>
        Public Function GetCellStyle(ByVal row As Integer, ByVal col As Integer) As CellStyle
            Dim s As CellStyle = Nothing
            _rows(row).estilos.TryGetValue(_cols(col), s)
            Return s
        End Function

        ''' <summary>The look the cell is painted with, every value resolved, as a new style.</summary>
        Public Function GetCellStyleDisplay(ByVal row As Integer, ByVal col As Integer) As CellStyle
            Dim s As New CellStyle(Me, "", Nothing)
            For Each clave As String In New String() {"BackColor", "ForeColor", "Font", "TextAlign", "WordWrap", "TextEffect", "Border.Color", "Border.Style"}
                Dim v As Object = ValorCelda(row, col, clave)
                If v IsNot Nothing Then s.valores(clave) = v
            Next
            Return s
        End Function

        Private Function EsFija(ByVal row As Integer, ByVal col As Integer) As Boolean
            Return row < _rows.Fixed OrElse col < _cols.Fixed
        End Function

        ''' <summary>
        ''' One value of the cell's look: its own style (without the built-in style it is based on),
        ''' then the column's style, then Normal or Fixed, then the grid.
        ''' </summary>
        Friend Function ValorCelda(ByVal row As Integer, ByVal col As Integer, ByVal clave As String) As Object
            Dim fija As Boolean = EsFija(row, col)
            Dim columna As Column = _cols(col)
            Dim baseEstilo As CellStyle = If(fija, _styles.Fixed, _styles.Normal)
            Dim propio As CellStyle = Nothing
            Dim v As Object
            If _rows(row).estilos.TryGetValue(columna, propio) Then
                If propio.raiz Then
                    baseEstilo = propio
                Else
                    v = propio.Buscar(clave, False)
                    If v IsNot Nothing Then Return v
                End If
            End If
            Dim deColumna As CellStyle = columna.EstiloSiExiste(fija)
            If deColumna IsNot Nothing Then
                v = deColumna.Buscar(clave, False)
                If v IsNot Nothing Then Return v
            End If
            If clave = "TextAlign" AndAlso Not fija AndAlso columna.TextAlign <> TextAlignEnum.GeneralCenter Then Return columna.TextAlign
            v = baseEstilo.Buscar(clave, True)
            If v IsNot Nothing Then Return v
            Return ValorPorDefecto(clave, fija)
        End Function

        Friend Function ValorPorDefecto(ByVal clave As String, ByVal fija As Boolean) As Object
            Select Case clave
                Case "BackColor" : Return If(fija, SystemColors.Control, BackColor)
                Case "ForeColor" : Return ForeColor
                Case "Font" : Return Font
            End Select
            Return Nothing
        End Function

        Private Sub LeerStyleInfo(ByVal texto As String)
            For Each entrada As String In texto.Split("|"c)
                entrada = entrada.Trim()
                If entrada = "" Then Continue For
                Dim llave As Integer = entrada.IndexOf("{"c)
                Dim cabecera As String = If(llave < 0, entrada, entrada.Substring(0, llave)).Trim()
                Dim cuerpo As String = If(llave < 0, "", entrada.Substring(llave + 1).TrimEnd("}"c))
                Dim partes() As String = cabecera.Split(":"c)
                Dim s As CellStyle = _styles(partes(0).Trim())
                If s Is Nothing OrElse Not s.raiz Then s = _styles.Add(partes(0).Trim(), If(partes.Length > 1, partes(1).Trim(), "Normal"))
                For Each par As String In cuerpo.Split(";"c)
                    Dim igual As Integer = par.IndexOf("="c)
                    If igual < 0 Then Continue For
                    Dim clave As String = par.Substring(0, igual).Trim()
                    Dim valor As String = par.Substring(igual + 1).Trim()
                    Try
                        Select Case clave.ToLowerInvariant()
                            Case "backcolor" : s.BackColor = LeerColor(valor)
                            Case "forecolor" : s.ForeColor = LeerColor(valor)
                            Case "bordercolor" : s.Border.Color = LeerColor(valor)
                            Case "textalign" : s.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), valor, True), TextAlignEnum)
                            Case "wordwrap" : s.WordWrap = Boolean.Parse(valor)
                            Case "font"
                                Dim f() As String = valor.Split(","c)
                                Dim estilo As FontStyle = FontStyle.Regular
                                For i As Integer = 2 To f.Length - 1
                                    estilo = estilo Or CType([Enum].Parse(GetType(FontStyle), f(i).Trim(), True), FontStyle)
                                Next
                                s.Font = New Font(f(0).Trim(), Single.Parse(f(1).Trim(), Globalization.CultureInfo.InvariantCulture), estilo)
                        End Select
                    Catch ex As Exception
                        ' A value that does not read is left out; the style keeps the rest.
                    End Try
                Next
            Next
        End Sub

        Private Shared Function LeerColor(ByVal valor As String) As Color
            If valor.StartsWith("#") Then Return ColorTranslator.FromHtml(valor)
            Return Color.FromName(valor)
        End Function
#End Region

#Region "Columnas desde ColumnInfo"
        Private Sub LeerColumnInfo(ByVal texto As String)
            Dim entradas() As String = texto.Split("|"c)
            If texto.Trim() = "" Then Exit Sub
            _cols.Count = 0
            _cols.Count = entradas.Length
            For i As Integer = 0 To entradas.Length - 1
                Dim f() As String = entradas(i).Trim().Split(";"c)
                Dim c As Column = _cols(i)
                c.Name = Campo(f, 0)
                c.Caption = Campo(f, 1).Replace("\n", vbCrLf)
                If Campo(f, 2) <> "" Then c.Width = CInt(Campo(f, 2))
                Select Case Campo(f, 3).ToLowerInvariant()
                    Case "string" : c.DataType = GetType(String)
                    Case "integer" : c.DataType = GetType(Integer)
                    Case "long" : c.DataType = GetType(Long)
                    Case "decimal" : c.DataType = GetType(Decimal)
                    Case "double" : c.DataType = GetType(Double)
                    Case "date" : c.DataType = GetType(Date)
                    Case "boolean" : c.DataType = GetType(Boolean)
                End Select
                c.Format = Campo(f, 4)
                If Campo(f, 5) <> "" Then c.AllowEditing = Boolean.Parse(Campo(f, 5))
                If Campo(f, 6) <> "" Then c.Visible = Boolean.Parse(Campo(f, 6))
            Next
        End Sub

        Private Shared Function Campo(ByVal f() As String, ByVal i As Integer) As String
            If i < f.Length Then Return f(i).Trim()
            Return ""
        End Function
#End Region

#Region "Disposición"
        ' Called by the collections when rows, columns or sizes change.
        Friend Sub CambioFilas()
            If _row >= _rows.Count Then _row = _rows.Count - 1
            If _rowSel >= _rows.Count Then _rowSel = _row
            If _row < _rows.Fixed AndAlso _row <> -1 AndAlso _rows.Count <= _rows.Fixed Then _row = -1 : _rowSel = -1
            If _row = -1 AndAlso _rows.Count > _rows.Fixed Then _row = _rows.Fixed : _rowSel = _row
            If _row >= 0 AndAlso _col = -1 AndAlso _cols.Count > _cols.Fixed Then _col = _cols.Fixed : _colSel = _col
            If _editando AndAlso _filaEdicion >= _rows.Count Then CancelarEdicion()
            CambioDisposicion()
        End Sub

        Friend Sub CambioColumnas()
            If _col >= _cols.Count Then _col = _cols.Count - 1 : _colSel = _col
            If _colSel >= _cols.Count Then _colSel = _col
            If _col = -1 AndAlso _row >= 0 AndAlso _cols.Count > _cols.Fixed Then _col = _cols.Fixed : _colSel = _col
            If _editando AndAlso _colEdicion >= _cols.Count Then CancelarEdicion()
            CambioDisposicion()
        End Sub

        Friend Sub CambioDisposicion()
            If _topRow < _rows.Fixed OrElse _topRow >= _rows.Count Then _topRow = Math.Max(_rows.Fixed, Math.Min(_topRow, _rows.Count - 1))
            If _leftCol < _cols.Fixed OrElse _leftCol >= _cols.Count Then _leftCol = Math.Max(_cols.Fixed, Math.Min(_leftCol, _cols.Count - 1))
            AjustarBarras()
            Invalidate()
        End Sub

        Private Function AltoFijo() As Integer
            Dim h As Integer = 0
            For r As Integer = 0 To Math.Min(_rows.Fixed, _rows.Count) - 1
                h += _rows(r).Height
            Next
            Return h
        End Function

        Private Function AnchoFijo() As Integer
            Dim w As Integer = 0
            For c As Integer = 0 To Math.Min(_cols.Fixed, _cols.Count) - 1
                w += _cols(c).WidthDisplay
            Next
            Return w
        End Function

        ''' <summary>Top of the row in client coordinates.</summary>
        Friend Function YFila(ByVal row As Integer) As Integer
            If row < _rows.Fixed Then
                Dim y As Integer = 0
                For r As Integer = 0 To row - 1
                    y += _rows(r).Height
                Next
                Return y
            End If
            Dim yy As Integer = AltoFijo()
            If row >= _topRow Then
                For r As Integer = _topRow To row - 1
                    yy += _rows(r).Height
                Next
            Else
                For r As Integer = row To _topRow - 1
                    yy -= _rows(r).Height
                Next
            End If
            Return yy
        End Function

        ''' <summary>Left edge of the column in client coordinates.</summary>
        Friend Function XCol(ByVal col As Integer) As Integer
            If col < _cols.Fixed Then
                Dim x As Integer = 0
                For c As Integer = 0 To col - 1
                    x += _cols(c).WidthDisplay
                Next
                Return x
            End If
            Dim xx As Integer = AnchoFijo()
            If col >= _leftCol Then
                For c As Integer = _leftCol To col - 1
                    xx += _cols(c).WidthDisplay
                Next
            Else
                For c As Integer = col To _leftCol - 1
                    xx -= _cols(c).WidthDisplay
                Next
            End If
            Return xx
        End Function

        Public Function GetCellRect(ByVal row As Integer, ByVal col As Integer) As Rectangle
            Return New Rectangle(XCol(col), YFila(row), _cols(col).WidthDisplay, _rows(row).Height)
        End Function

        ''' <summary>The client area less the scroll bars.</summary>
        Private Function AreaCeldas() As Rectangle
            Dim w As Integer = ClientSize.Width - If(_vScroll.Visible, _vScroll.Width, 0)
            Dim h As Integer = ClientSize.Height - If(_hScroll.Visible, _hScroll.Height, 0)
            Return New Rectangle(0, 0, Math.Max(0, w), Math.Max(0, h))
        End Function

        ''' <summary>Shows the scroll bars the contents need and sets their ranges.</summary>
        Private Sub AjustarBarras()
            If _ajustandoBarras OrElse _rows Is Nothing OrElse _cols Is Nothing Then Exit Sub
            _ajustandoBarras = True
            Try
                Dim altoTotal As Integer = 0, anchoTotal As Integer = 0
                For Each r As Row In _rows.lista
                    altoTotal += r.Height
                Next
                For Each c As Column In _cols.lista
                    anchoTotal += c.WidthDisplay
                Next
                Dim sb As Integer = SystemInformation.VerticalScrollBarWidth
                Dim puedeV As Boolean = (_scrollBars And ScrollBars.Vertical) <> 0
                Dim puedeH As Boolean = (_scrollBars And ScrollBars.Horizontal) <> 0
                Dim verV As Boolean = puedeV AndAlso altoTotal > ClientSize.Height
                Dim verH As Boolean = puedeH AndAlso anchoTotal > ClientSize.Width - If(verV, sb, 0)
                If Not verV AndAlso verH Then verV = puedeV AndAlso altoTotal > ClientSize.Height - sb
                If Not verV AndAlso _topRow <> _rows.Fixed AndAlso _rows.Count > _rows.Fixed Then _topRow = _rows.Fixed
                If Not verH AndAlso _leftCol <> _cols.Fixed AndAlso _cols.Count > _cols.Fixed Then _leftCol = _cols.Fixed
                _vScroll.Visible = verV
                _hScroll.Visible = verH
                If verV Then
                    _vScroll.SetBounds(ClientSize.Width - sb, 0, sb, ClientSize.Height - If(verH, sb, 0))
                    Dim visibles As Integer = Math.Max(1, (ClientSize.Height - If(verH, sb, 0) - AltoFijo()) \ Math.Max(1, _rows.DefaultSize))
                    _vScroll.Minimum = _rows.Fixed
                    _vScroll.LargeChange = visibles
                    _vScroll.Maximum = Math.Max(_rows.Fixed, _rows.Count - 1)
                    _vScroll.Value = Math.Max(_vScroll.Minimum, Math.Min(_topRow, _vScroll.Maximum))
                End If
                If verH Then
                    _hScroll.SetBounds(0, ClientSize.Height - sb, ClientSize.Width - If(verV, sb, 0), sb)
                    _hScroll.Minimum = _cols.Fixed
                    _hScroll.LargeChange = 1
                    _hScroll.Maximum = Math.Max(_cols.Fixed, _cols.Count - 1)
                    _hScroll.Value = Math.Max(_hScroll.Minimum, Math.Min(_leftCol, _hScroll.Maximum))
                End If
            Finally
                _ajustandoBarras = False
            End Try
        End Sub

        Private Sub _vScroll_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _vScroll.Scroll
            PonerTopRow(e.NewValue)
        End Sub

        Private Sub _hScroll_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _hScroll.Scroll
            LeftCol = e.NewValue
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            PonerTopRow(_topRow - Math.Sign(e.Delta) * 3)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            CambioDisposicion()
        End Sub

        ''' <summary>Makes the row tall enough for the wrapped text of its shown cells.</summary>
        Public Sub AutoSizeRow(ByVal row As Integer)
            Dim alto As Integer = _rows.DefaultSize
            Using g As Graphics = CreateGraphics()
                For c As Integer = 0 To _cols.Count - 1
                    If Not _cols(c).Visible Then Continue For
                    Dim texto As String = GetDataDisplay(row, c)
                    If texto = "" Then Continue For
                    Dim fuente As Font = CType(ValorCelda(row, c, "Font"), Font)
                    Dim ajusta As Object = ValorCelda(row, c, "WordWrap")
                    Dim ancho As Integer = If(ajusta IsNot Nothing AndAlso CBool(ajusta), Math.Max(1, _cols(c).Width - 4), Integer.MaxValue)
                    alto = Math.Max(alto, CInt(Math.Ceiling(g.MeasureString(texto, fuente, ancho).Height)) + 4)
                Next
            End Using
            _rows(row).Height = alto
        End Sub
#End Region

#Region "Pintado"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            AjustarBarras()
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = AreaCeldas()
            g.Clear(SystemColors.AppWorkspace)
            Dim fijoAlto As Integer = AltoFijo(), fijoAncho As Integer = AnchoFijo()
            Dim filas As New List(Of Integer), columnas As New List(Of Integer)
            Dim y As Integer = fijoAlto
            For r As Integer = _topRow To _rows.Count - 1
                If y >= area.Bottom Then Exit For
                If r >= _rows.Fixed Then filas.Add(r) : y += _rows(r).Height
            Next
            Dim x As Integer = fijoAncho
            For c As Integer = _leftCol To _cols.Count - 1
                If x >= area.Right Then Exit For
                If c >= _cols.Fixed AndAlso _cols(c).Visible Then columnas.Add(c) : x += _cols(c).Width
            Next
            Dim filasFijas As New List(Of Integer), colsFijas As New List(Of Integer)
            For r As Integer = 0 To Math.Min(_rows.Fixed, _rows.Count) - 1
                filasFijas.Add(r)
            Next
            For c As Integer = 0 To Math.Min(_cols.Fixed, _cols.Count) - 1
                If _cols(c).Visible Then colsFijas.Add(c)
            Next
            ' Data cells, then the heading column, then the heading rows (merged where allowed).
            g.SetClip(Rectangle.Intersect(area, New Rectangle(fijoAncho, fijoAlto, area.Width, area.Height)))
            For Each r As Integer In filas
                For Each c As Integer In columnas
                    PintarCelda(g, r, c, GetCellRect(r, c))
                Next
            Next
            g.SetClip(Rectangle.Intersect(area, New Rectangle(0, fijoAlto, fijoAncho, area.Height)))
            For Each r As Integer In filas
                For Each c As Integer In colsFijas
                    PintarCelda(g, r, c, GetCellRect(r, c))
                Next
            Next
            g.SetClip(area)
            Dim hechas As New HashSet(Of String)
            Dim todas As New List(Of Integer)(colsFijas)
            todas.AddRange(columnas)
            For Each r As Integer In filasFijas
                For Each c As Integer In todas
                    Dim rg As Rectangle = RangoCombinado(r, c)
                    If hechas.Add(rg.ToString()) Then
                        Dim rect As Rectangle = Rectangle.Union(GetCellRect(rg.Top, rg.Left), GetCellRect(rg.Bottom, rg.Right))
                        If c >= _cols.Fixed Then g.SetClip(Rectangle.Intersect(area, New Rectangle(fijoAncho, 0, area.Width, area.Height))) Else g.SetClip(area)
                        PintarCelda(g, r, c, rect)
                    End If
                Next
            Next
            g.ResetClip()
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' The merged block a heading cell belongs to, as a Rectangle of cell indexes (Left/Top =
        ''' first column/row, Right/Bottom = last). A heading cell with no value joins the one above;
        ''' heading cells merge down their column when the column allows merging and the texts are
        ''' equal, and across their row when the row allows merging and the texts are equal.
        ''' </summary>
        Private Function RangoCombinado(ByVal r As Integer, ByVal c As Integer) As Rectangle
            Dim r1 As Integer = r, r2 As Integer = r, c1 As Integer = c, c2 As Integer = c
            ' Here every value but None merges the same way, and only the heading rows (OnPaint
            ' asks for no other blocks). C1FlexGrid tells its modes apart: Free and the Restrict
            ' modes merge data cells as well.
            If _allowMerging = AllowMergingEnum.None Then Return Rectangle.FromLTRB(c, r, c, r)
            Dim texto As String = GetDataDisplay(r, c)
            Dim porColumna As Boolean = _cols(c).AllowMerging
            Do While r1 > 0 AndAlso (GetData(r1, c) Is Nothing OrElse porColumna AndAlso GetDataDisplay(r1 - 1, c) = texto)
                If GetData(r1, c) Is Nothing Then texto = GetDataDisplay(r1 - 1, c)
                r1 -= 1
            Loop
            Do While r2 + 1 < _rows.Fixed AndAlso (GetData(r2 + 1, c) Is Nothing OrElse porColumna AndAlso GetDataDisplay(r2 + 1, c) = texto)
                r2 += 1
            Loop
            If r1 = r2 AndAlso _rows(r).AllowMerging AndAlso texto.Trim() <> "" Then
                Do While c1 - 1 >= 0 AndAlso _cols(c1 - 1).Visible AndAlso GetDataDisplay(r, c1 - 1) = texto
                    c1 -= 1
                Loop
                Do While c2 + 1 < _cols.Count AndAlso GetDataDisplay(r, c2 + 1) = texto
                    c2 += 1
                Loop
                Do While c2 > c1 AndAlso Not _cols(c2).Visible
                    c2 -= 1
                Loop
            End If
            Return Rectangle.FromLTRB(c1, r1, c2, r2)
        End Function

        Private Function EnSeleccion(ByVal r As Integer, ByVal c As Integer) As Boolean
            If r < _rows.Fixed OrElse c < _cols.Fixed OrElse _row < 0 Then Return False
            If _rows(r).Selected Then Return True
            ' In Row mode this stub highlights only rows marked Selected, and the Selection still
            ' spans just the columns between Col and ColSel. C1FlexGrid's Row mode selects and
            ' highlights whole rows from Row to RowSel.
            If _selectionMode = SelectionModeEnum.Row Then Return False
            Dim s As CellRange = Selection
            If s.r1 = s.r2 AndAlso s.c1 = s.c2 Then Return False
            Return r >= s.r1 AndAlso r <= s.r2 AndAlso c >= s.c1 AndAlso c <= s.c2
        End Function

        Private Sub PintarCelda(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal rect As Rectangle)
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub
            Dim fija As Boolean = EsFija(r, c)
            Dim fondo As Color = CType(ValorCelda(r, c, "BackColor"), Color)
            Dim tinta As Color = CType(ValorCelda(r, c, "ForeColor"), Color)
            Dim fuente As Font = CType(ValorCelda(r, c, "Font"), Font)
            Dim cursor As Boolean = (r = _row AndAlso c = _col AndAlso Not fija)
            If EnSeleccion(r, c) AndAlso Not cursor Then
                fondo = _styles.Highlight.BackColor : tinta = _styles.Highlight.ForeColor
            ElseIf cursor Then
                Dim foco As CellStyle = _styles.Focus
                If foco.valores.ContainsKey("BackColor") Then fondo = foco.BackColor
                If foco.valores.ContainsKey("ForeColor") Then tinta = foco.ForeColor
                If foco.valores.ContainsKey("Font") Then fuente = foco.Font
            End If
            If fondo.A < 255 Then g.FillRectangle(Brushes.White, rect)
            Using b As New SolidBrush(fondo)
                g.FillRectangle(b, rect)
            End Using
            Dim texto As String = GetDataDisplay(r, c)
            If texto <> "" Then
                Dim alineacion As TextAlignEnum = CType(If(ValorCelda(r, c, "TextAlign"), TextAlignEnum.GeneralCenter), TextAlignEnum)
                Dim ajusta As Object = ValorCelda(r, c, "WordWrap")
                Using sf As New StringFormat()
                    sf.LineAlignment = StringAlignment.Center
                    sf.Trimming = StringTrimming.EllipsisCharacter
                    If ajusta Is Nothing OrElse Not CBool(ajusta) Then sf.FormatFlags = StringFormatFlags.NoWrap
                    Select Case alineacion
                        Case TextAlignEnum.LeftCenter : sf.Alignment = StringAlignment.Near
                        Case TextAlignEnum.CenterCenter : sf.Alignment = StringAlignment.Center
                        Case TextAlignEnum.RightCenter : sf.Alignment = StringAlignment.Far
                        Case Else
                            Dim v As Object = GetData(r, c)
                            sf.Alignment = If(EsNumero(v), StringAlignment.Far, StringAlignment.Near)
                    End Select
                    Using b As New SolidBrush(tinta)
                        g.DrawString(texto, fuente, b, RectangleF.FromLTRB(rect.Left + 2, rect.Top + 1, rect.Right - 2, rect.Bottom - 1), sf)
                    End Using
                End Using
            End If
            Dim borde As Color = CType(If(ValorCelda(r, c, "Border.Color"), Color.Empty), Color)
            If borde.IsEmpty Then borde = If(fija, SystemColors.ControlDark, Color.FromArgb(200, 200, 200))
            Using p As New Pen(borde)
                g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
            End Using
            ' Every FocusRect value but None gets the same dotted rectangle here. C1FlexGrid draws
            ' Light, Heavy, Solid, Raised and Inset differently.
            If cursor AndAlso _focusRect <> FocusRectEnum.None AndAlso Not _editando Then
                Using p As New Pen(Color.Black)
                    p.DashStyle = Drawing2D.DashStyle.Dot
                    g.DrawRectangle(p, rect.Left + 1, rect.Top + 1, rect.Width - 4, rect.Height - 4)
                End Using
            End If
        End Sub

        Private Shared Function EsNumero(ByVal v As Object) As Boolean
            Return TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse _
                   TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short
        End Function
#End Region

#Region "Ratón"
        ''' <summary>The cell at a client point, as (row, col); -1 where there is none.</summary>
        Private Function CeldaEn(ByVal x As Integer, ByVal y As Integer) As Point
            Dim fila As Integer = -1, col As Integer = -1
            Dim area As Rectangle = AreaCeldas()
            If area.Contains(x, y) Then
                For r As Integer = 0 To _rows.Count - 1
                    If r >= _rows.Fixed AndAlso r < _topRow Then Continue For
                    Dim top As Integer = YFila(r)
                    If top > area.Bottom Then Exit For
                    If y >= top AndAlso y < top + _rows(r).Height Then fila = r : Exit For
                Next
                For c As Integer = 0 To _cols.Count - 1
                    If Not _cols(c).Visible OrElse (c >= _cols.Fixed AndAlso c < _leftCol) Then Continue For
                    Dim left As Integer = XCol(c)
                    If left > area.Right Then Exit For
                    If x >= left AndAlso x < left + _cols(c).Width Then col = c : Exit For
                Next
            End If
            Return New Point(col, fila)
        End Function

        ''' <summary>The column whose right edge in a heading row is under x (for resizing), or -1.</summary>
        Private Function BordeColumna(ByVal x As Integer, ByVal y As Integer) As Integer
            ' Any value but None resizes columns only, by their right edge in a heading row. In
            ' C1FlexGrid, Rows and Both also let rows be resized by their bottom edge, and Columns
            ' alone does not.
            If _allowResizing = AllowResizingEnum.None OrElse y >= AltoFijo() Then Return -1
            For c As Integer = 0 To _cols.Count - 1
                If Not _cols(c).Visible OrElse (c >= _cols.Fixed AndAlso c < _leftCol) Then Continue For
                Dim derecha As Integer = XCol(c) + _cols(c).Width
                If Math.Abs(x - derecha) <= 2 Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If _editando Then FinishEditing()
            If Not Focused Then Focus()
            Dim celda As Point = CeldaEn(e.X, e.Y)
            Dim borde As Integer = If(e.Button = MouseButtons.Left, BordeColumna(e.X, e.Y), -1)
            If borde >= 0 Then
                Dim a As New RowColEventArgs(-1, borde)
                RaiseEvent BeforeResizeColumn(Me, a)
                If Not a.Cancel Then
                    _colRedimension = borde : _xRedimension = e.X : _anchoRedimension = _cols(borde).Width
                End If
            ElseIf celda.Y >= 0 AndAlso celda.X >= 0 Then
                Dim r As Integer = celda.Y, c As Integer = celda.X
                If r < _rows.Fixed Then
                    If c >= _cols.Fixed AndAlso e.Button = MouseButtons.Left Then _colArrastre = c
                ElseIf c < _cols.Fixed Then
                    Dim cc As Integer = If(_col >= _cols.Fixed, _col, PrimeraColumnaVisible())
                    If (ModifierKeys And Keys.Shift) <> 0 AndAlso _row >= 0 Then
                        MoverCursor(_row, _col, r, _cols.Count - 1)
                    Else
                        MoverCursor(r, cc, r, cc)
                    End If
                ElseIf e.Button = MouseButtons.Left AndAlso (ModifierKeys And Keys.Shift) <> 0 AndAlso _row >= 0 Then
                    MoverCursor(_row, _col, r, c)
                ElseIf e.Button = MouseButtons.Left OrElse Not EnSeleccion(r, c) Then
                    MoverCursor(r, c, r, c)
                    _seleccionando = (e.Button = MouseButtons.Left AndAlso _row = r AndAlso _col = c)
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Dim celda As Point = CeldaEn(e.X, e.Y)
            If celda.Y <> _mouseRow OrElse celda.X <> _mouseCol Then
                _mouseRow = celda.Y : _mouseCol = celda.X
                If _mouseRow >= 0 AndAlso _mouseCol >= 0 Then RaiseEvent MouseHoverCell(Me, EventArgs.Empty)
            End If
            If _colRedimension >= 0 Then
                _cols(_colRedimension).Width = Math.Max(2, _anchoRedimension + e.X - _xRedimension)
            ElseIf _seleccionando AndAlso celda.Y >= _rows.Fixed AndAlso celda.X >= _cols.Fixed Then
                MoverCursor(_row, _col, celda.Y, celda.X)
            ElseIf _colRedimension < 0 AndAlso e.Button = MouseButtons.None Then
                Cursor = If(BordeColumna(e.X, e.Y) >= 0, Cursors.VSplit, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If _colRedimension >= 0 Then
                Dim c As Integer = _colRedimension
                _colRedimension = -1
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, c))
            ElseIf _colArrastre >= 0 Then
                Dim destino As Integer = CeldaEn(e.X, Math.Min(e.Y, AltoFijo() - 1)).X
                Dim origen As Integer = _colArrastre
                _colArrastre = -1
                If destino >= _cols.Fixed AndAlso destino <> origen Then
                    Dim a As New DragRowColEventArgs(origen, destino)
                    RaiseEvent BeforeDragColumn(Me, a)
                    If Not a.Cancel Then _cols.Mover(origen, destino)
                End If
            End If
            _seleccionando = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            Dim p As Point = PointToClient(MousePosition)
            Dim celda As Point = CeldaEn(p.X, p.Y)
            If celda.Y = _row AndAlso celda.X = _col AndAlso Not _editando Then StartEditing()
        End Sub

        Private Function PrimeraColumnaVisible() As Integer
            For c As Integer = _cols.Fixed To _cols.Count - 1
                If _cols(c).Visible Then Return c
            Next
            Return -1
        End Function
#End Region

#Region "Teclado"
        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab, Keys.Enter, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Escape
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _rows.Count <= _rows.Fixed Then Exit Sub
            Dim extender As Boolean = e.Shift AndAlso _selectionMode <> SelectionModeEnum.Cell
            Dim r As Integer = If(extender, _rowSel, _row), c As Integer = If(extender, _colSel, _col)
            If r < _rows.Fixed Then r = _rows.Fixed
            If c < _cols.Fixed Then c = PrimeraColumnaVisible()
            Dim pagina As Integer = Math.Max(1, BottomRow - _topRow)
            Select Case e.KeyCode
                Case Keys.Up : r = Math.Max(_rows.Fixed, r - 1)
                Case Keys.Down : r = Math.Min(_rows.Count - 1, r + 1)
                Case Keys.Left : c = ColumnaVisible(c, -1)
                Case Keys.Right : c = ColumnaVisible(c, 1)
                Case Keys.PageUp : r = Math.Max(_rows.Fixed, r - pagina)
                Case Keys.PageDown : r = Math.Min(_rows.Count - 1, r + pagina)
                Case Keys.Home : If e.Control Then r = _rows.Fixed Else c = PrimeraColumnaVisible()
                Case Keys.End : If e.Control Then r = _rows.Count - 1 Else c = ColumnaVisible(_cols.Count, -1)
                Case Keys.Tab
                    Avanzar(_keyActionTab, e.Shift) : e.Handled = True : Exit Sub
                Case Keys.Enter
                    Avanzar(_keyActionEnter, False) : e.Handled = True : Exit Sub
                Case Keys.F2
                    StartEditing() : e.Handled = True : Exit Sub
                Case Else
                    Exit Sub
            End Select
            e.Handled = True
            If extender Then
                MoverCursor(_row, _col, r, c)
            Else
                MoverCursor(r, c, r, c)
            End If
            ShowCell(r, c)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse _editando OrElse Char.IsControl(e.KeyChar) Then Exit Sub
            If _row >= _rows.Fixed AndAlso _col >= _cols.Fixed Then
                e.Handled = True
                StartEditing(_row, _col, e.KeyChar)
            End If
        End Sub

        ''' <summary>The next shown column from c in direction paso (c itself if there is none).</summary>
        Private Function ColumnaVisible(ByVal c As Integer, ByVal paso As Integer) As Integer
            Dim i As Integer = c + paso
            Do While i >= _cols.Fixed AndAlso i < _cols.Count
                If _cols(i).Visible Then Return i
                i += paso
            Loop
            Return Math.Min(c, _cols.Count - 1)
        End Function

        ''' <summary>Moves the cursor as Enter or Tab do: across (wrapping to the next row) or down.</summary>
        Private Sub Avanzar(ByVal accion As KeyActionEnum, ByVal atras As Boolean)
            If _row < _rows.Fixed Then Exit Sub
            Dim r As Integer = _row, c As Integer = _col
            If accion = KeyActionEnum.MoveDown Then
                r = Math.Min(_rows.Count - 1, r + 1)
            ElseIf accion = KeyActionEnum.MoveAcross Then
                Dim paso As Integer = If(atras, -1, 1)
                Dim sig As Integer = ColumnaVisible(c, paso)
                If sig = c OrElse (paso > 0 AndAlso sig < c) Then
                    If Not atras AndAlso r < _rows.Count - 1 Then r += 1 : sig = PrimeraColumnaVisible()
                    If atras AndAlso r > _rows.Fixed Then r -= 1 : sig = ColumnaVisible(_cols.Count, -1)
                End If
                c = sig
            Else
                Exit Sub
            End If
            MoverCursor(r, c, r, c)
            ShowCell(r, c)
        End Sub
#End Region

#Region "Edición"
        ''' <summary>Starts editing the cursor cell.</summary>
        Public Function StartEditing() As Boolean
            Return StartEditing(_row, _col, ChrW(0))
        End Function

        ''' <summary>
        ''' Moves to the cell and opens the editor on it, after BeforeEdit (which may refuse) and
        ''' before StartEdit. A character other than ChrW(0) replaces the text, as when typing starts
        ''' the edit.
        ''' </summary>
        Public Function StartEditing(ByVal row As Integer, ByVal col As Integer, ByVal key As Char) As Boolean
            If _editando Then
                If row = _filaEdicion AndAlso col = _colEdicion Then Return True
                FinishEditing()
            End If
            If row < _rows.Fixed OrElse row >= _rows.Count OrElse col < _cols.Fixed OrElse col >= _cols.Count Then Return False
            If Not _allowEditing OrElse Not _cols(col).AllowEditing Then Return False
            If row <> _row OrElse col <> _col Then
                MoverCursor(row, col, row, col)
                If row <> _row OrElse col <> _col Then Return False
            End If
            Dim a As New RowColEventArgs(row, col)
            RaiseEvent BeforeEdit(Me, a)
            If a.Cancel OrElse _row < _rows.Fixed OrElse _col < _cols.Fixed Then Return False
            row = _row : col = _col
            ShowCell(row, col)
            _filaEdicion = row : _colEdicion = col
            Dim v As Object = GetData(row, col)
            _editor.Font = CType(ValorCelda(row, col, "Font"), Font)
            ' The editor is always a plain TextBox holding the value's ToString, whatever the
            ' DataType. C1FlexGrid edits Boolean columns with a check box and Date columns with a
            ' date picker.
            _editor.Text = If(key <> ChrW(0), key.ToString(), If(v Is Nothing, "", v.ToString()))
            Dim rect As Rectangle = GetCellRect(row, col)
            _editor.SetBounds(rect.Left, rect.Top, Math.Max(rect.Width, 10), Math.Max(rect.Height, 10))
            _editando = True
            _editor.Visible = True
            _editor.BringToFront()
            _editor.Focus()
            If key <> ChrW(0) Then _editor.SelectionStart = _editor.Text.Length Else _editor.SelectAll()
            RaiseEvent StartEdit(Me, New RowColEventArgs(row, col))
            Invalidate()
            Return True
        End Function

        ''' <summary>
        ''' Closes the editor and keeps its text: LeaveEdit (the editor is still there and its text
        ''' may be changed), then the value goes into the cell, then AfterEdit.
        ''' </summary>
        Public Sub FinishEditing()
            If Not _editando OrElse _terminando Then Exit Sub
            _terminando = True
            Try
                Dim r As Integer = _filaEdicion, c As Integer = _colEdicion
                RaiseEvent LeaveEdit(Me, New RowColEventArgs(r, c))
                If Not _editando Then Exit Sub
                Dim texto As String = _editor.Text
                _editando = False
                _editor.Visible = False
                If r < _rows.Count AndAlso c < _cols.Count Then
                    SetData(r, c, texto)
                    RaiseEvent AfterEdit(Me, New RowColEventArgs(r, c))
                End If
                If ContainsFocus AndAlso Not Focused Then Focus()
            Finally
                _terminando = False
            End Try
            Invalidate()
        End Sub

        Private Sub CancelarEdicion()
            _editando = False
            _editor.Visible = False
            If ContainsFocus Then Focus()
            Invalidate()
        End Sub

        Private Sub _editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _editor.KeyDown
            Dim a As New KeyEditEventArgs(_filaEdicion, _colEdicion, e.KeyData)
            RaiseEvent KeyDownEdit(Me, a)
            If a.Handled Then e.Handled = True : e.SuppressKeyPress = True : Exit Sub
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True : e.SuppressKeyPress = True
                    CancelarEdicion()
                Case Keys.Enter
                    e.Handled = True : e.SuppressKeyPress = True
                    FinishEditing()
                    Avanzar(_keyActionEnter, False)
                Case Keys.Tab
                    e.Handled = True : e.SuppressKeyPress = True
                    FinishEditing()
                    Avanzar(_keyActionTab, e.Shift)
                Case Keys.Up, Keys.Down
                    e.Handled = True : e.SuppressKeyPress = True
                    Dim r As Integer = _filaEdicion + If(e.KeyCode = Keys.Up, -1, 1)
                    FinishEditing()
                    If r >= _rows.Fixed AndAlso r < _rows.Count Then MoverCursor(r, _col, r, _col) : ShowCell(r, _col)
            End Select
        End Sub

        Private Sub _editor_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _editor.KeyUp
            If Not _editando Then Exit Sub
            Dim a As New KeyEditEventArgs(_filaEdicion, _colEdicion, e.KeyData)
            RaiseEvent KeyUpEdit(Me, a)
            If a.Handled Then e.Handled = True
        End Sub

        Private Sub _editor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles _editor.LostFocus
            If _editando AndAlso _editor.Visible Then FinishEditing()
        End Sub

        ''' <summary>The in-place text box; it keeps Tab, Enter, Escape and the arrows for the grid.</summary>
        Private Class EditorCelda
            Inherits TextBox
            Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
                Select Case keyData And Keys.KeyCode
                    Case Keys.Tab, Keys.Enter, Keys.Escape, Keys.Up, Keys.Down
                        Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class
#End Region

    End Class

End Namespace
