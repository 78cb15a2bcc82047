' Stands in for ComponentOne's C1.Win.C1FlexGrid grid library (no registry serves it): the rows,
' columns, cell ranges, cell styles, enums and event arguments that BrateTo's grids call, written from
' those callers. The control itself is in C1FlexGrid.vb, beside this file.

Namespace Global.C1.Win.C1FlexGrid

#Region "Enums"
    ''' <summary>
    ''' Plain classes hold the grid's model: enums, event-argument records, cell ranges, styles,
    ''' rows and columns, and most changes to them are handed back to the owning C1FlexGrid through
    ''' Invalidate, CambioDisposicion, CambioFilas or CambioColumnas. Cell values and per-cell
    ''' styles sit in each Row's dictionaries keyed by Column, so shrinking Cols.Count also strips
    ''' the removed columns' entries from every row. A CellStyle stores only the values set on it,
    ''' and its properties other than Border look the rest up along its basadoEn chain and then ask
    ''' the grid's ValorPorDefecto. Row and column indexes are positions in the collections' lists,
    ''' found with IndexOf on each call.
    ''' </summary>
    <Flags()> Public Enum ClearFlags
        Content = 1
        Style = 2
        All = 3
    End Enum

    Public Enum TextAlignEnum
        GeneralCenter = 0
        LeftCenter = 1
        CenterCenter = 2
        RightCenter = 3
    End Enum

    <Flags()> Public Enum EditFlags
        None = 0
        AutoSearch = 1
        CycleOnDoubleClick = 2
        MultiCheck = 4
        DelayedCommit = 8
        KeypadEdit = 16
        ExitOnLeftRightKeys = 32
        DefaultMask = 7
    End Enum

    Public Enum KeyActionEnum
        None = 0
        MoveDown = 1
        MoveAcross = 2
    End Enum

    Public Enum AllowMergingEnum
        None = 0
        FixedOnly = 1
        Spill = 2
    End Enum

    Public Enum AllowSortingEnum
        None = 0
        Free = 1
    End Enum

    Public Enum FocusRectEnum
        None = 0
        Inset = 1
    End Enum

    Public Enum AllowResizingEnum
        None = 0
        Columns = 1
    End Enum

    Public Enum BorderStyleEnum
        None = 0
        Flat = 1
        Inset = 2
    End Enum

    Public Enum SelectionModeEnum
        [Default] = 0
        Cell = 1
        Row = 2
    End Enum

    Public Enum TextEffectEnum
        Flat = 0
        Raised = 1
    End Enum
#End Region

#Region "Argumentos de eventos"
    Public Class RowColEventArgs
        Inherits EventArgs
        Private _row, _col As Integer
        Public Cancel As Boolean
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            _row = row : _col = col
        End Sub
        Public ReadOnly Property Row() As Integer
            Get
                Return _row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    Public Class KeyEditEventArgs
        Inherits KeyEventArgs
        Private _row, _col As Integer
        Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal keyData As Keys)
            MyBase.New(keyData)
            _row = row : _col = col
        End Sub
        Public ReadOnly Property Row() As Integer
            Get
                Return _row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Private _new As CellRange
        Public Cancel As Boolean
        Public Sub New(ByVal newRange As CellRange)
            _new = newRange
        End Sub
        Public ReadOnly Property NewRange() As CellRange
            Get
                Return _new
            End Get
        End Property
    End Class

    Public Class DragRowColEventArgs
        Inherits EventArgs
        Private _col, _position As Integer
        Public Cancel As Boolean
        Public Sub New(ByVal col As Integer, ByVal position As Integer)
            _col = col : _position = position
        End Sub
        Public ReadOnly Property Col() As Integer
            Get
                Return _col
            End Get
        End Property
        Public ReadOnly Property Position() As Integer
            Get
                Return _position
            End Get
        End Property
    End Class
#End Region

#Region "CellRange"
    ''' <summary>
    ''' A block of cells of one grid, r1..r2 x c1..c2 (kept in order, r1 &lt;= r2 and c1 &lt;= c2).
    ''' Assigning Data writes the same value into every cell of the block.
    ''' </summary>
    Public Class CellRange
        Public r1, c1, r2, c2 As Integer
        Private _grid As C1FlexGrid

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            _grid = grid
            r1 = Math.Min(row1, row2) : r2 = Math.Max(row1, row2)
            c1 = Math.Min(col1, col2) : c2 = Math.Max(col1, col2)
        End Sub

        Public Property Data() As Object
            Get
                Return _grid.GetData(r1, c1)
            End Get
            Set(ByVal value As Object)
                For r As Integer = r1 To r2
                    For c As Integer = c1 To c2
                        _grid.SetData(r, c, value)
                    Next
                Next
            End Set
        End Property

        Public ReadOnly Property TopRow() As Integer
            Get
                Return r1
            End Get
        End Property

        Public ReadOnly Property BottomRow() As Integer
            Get
                Return r2
            End Get
        End Property

        Public Function ContainsRow(ByVal row As Integer) As Boolean
            Return row >= r1 AndAlso row <= r2
        End Function
    End Class
#End Region

#Region "Estilos"
    ''' <summary>
    ''' Appearance of cells. A style keeps only the values set on it; the others come from the style
    ''' it is based on and, at the end of the chain, from the grid (BackColor, ForeColor, Font).
    ''' </summary>
    Public Class CellStyle
        Friend valores As New Dictionary(Of String, Object)
        Friend basadoEn As CellStyle
        Friend grid As C1FlexGrid
        Friend raiz As Boolean
        Private _name As String
        Private _border As CellBorder

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal name As String, ByVal basadoEn As CellStyle)
            Me.grid = grid : _name = name : Me.basadoEn = basadoEn
            _border = New CellBorder(Me)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>The value set on this style or on the styles it is based on, or Nothing.</summary>
        Friend Function Buscar(ByVal clave As String, ByVal incluirRaiz As Boolean) As Object
            Dim s As CellStyle = Me
            Do While s IsNot Nothing
                If s.raiz AndAlso Not incluirRaiz Then Return Nothing
                If s.valores.ContainsKey(clave) Then Return s.valores(clave)
                s = s.basadoEn
            Loop
            Return Nothing
        End Function

        Friend Sub Poner(ByVal clave As String, ByVal valor As Object)
            valores(clave) = valor
            If grid IsNot Nothing Then grid.Invalidate()
        End Sub

        Private Function Valor(ByVal clave As String) As Object
            Dim v As Object = Buscar(clave, True)
            If v Is Nothing AndAlso grid IsNot Nothing Then v = grid.ValorPorDefecto(clave, False)
            Return v
        End Function

        Public Property BackColor() As Color
            Get
                Return CType(Valor("BackColor"), Color)
            End Get
            Set(ByVal value As Color)
                Poner("BackColor", value)
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return CType(Valor("ForeColor"), Color)
            End Get
            Set(ByVal value As Color)
                Poner("ForeColor", value)
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return CType(Valor("Font"), Font)
            End Get
            Set(ByVal value As Font)
                Poner("Font", value)
            End Set
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                Dim v As Object = Valor("TextAlign")
                If v Is Nothing Then Return TextAlignEnum.GeneralCenter
                Return CType(v, TextAlignEnum)
            End Get
            Set(ByVal value As TextAlignEnum)
                Poner("TextAlign", value)
            End Set
        End Property

        Public Property WordWrap() As Boolean
            Get
                Dim v As Object = Valor("WordWrap")
                Return v IsNot Nothing AndAlso CBool(v)
            End Get
            Set(ByVal value As Boolean)
                Poner("WordWrap", value)
            End Set
        End Property

        Public Property TextEffect() As TextEffectEnum
            Get
                Dim v As Object = Valor("TextEffect")
                If v Is Nothing Then Return TextEffectEnum.Flat
                Return CType(v, TextEffectEnum)
            End Get
            Set(ByVal value As TextEffectEnum)
                Poner("TextEffect", value)
            End Set
        End Property

        Public ReadOnly Property Border() As CellBorder
            Get
                Return _border
            End Get
        End Property
    End Class

    Public Class CellBorder
        Private _style As CellStyle
        Friend Sub New(ByVal style As CellStyle)
            _style = style
        End Sub

        Public Property Color() As Color
            Get
                Dim v As Object = _style.Buscar("Border.Color", True)
                If v Is Nothing Then Return System.Drawing.Color.Empty
                Return CType(v, Color)
            End Get
            Set(ByVal value As Color)
                _style.Poner("Border.Color", value)
            End Set
        End Property

        Public Property Style() As BorderStyleEnum
            Get
                Dim v As Object = _style.Buscar("Border.Style", True)
                If v Is Nothing Then Return BorderStyleEnum.Flat
                Return CType(v, BorderStyleEnum)
            End Get
            Set(ByVal value As BorderStyleEnum)
                _style.Poner("Border.Style", value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The grid's named styles. The built-in ones (Normal, Fixed, Highlight, Focus, Frozen, Editor)
    ''' always exist; Add makes a named style based on another one.
    ''' </summary>
    Public Class CellStyleCollection
        Private _grid As C1FlexGrid
        Private _estilos As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal grid As C1FlexGrid)
            _grid = grid
            Dim normal As CellStyle = Nuevo("Normal", Nothing, True)
            Nuevo("Fixed", normal, True).valores("BackColor") = SystemColors.Control
            Dim resalte As CellStyle = Nuevo("Highlight", normal, True)
            resalte.valores("BackColor") = SystemColors.Highlight
            resalte.valores("ForeColor") = SystemColors.HighlightText
            Nuevo("Focus", normal, True)
            Nuevo("Frozen", normal, True)
            Nuevo("Editor", normal, True)
        End Sub

        Private Function Nuevo(ByVal name As String, ByVal basadoEn As CellStyle, ByVal raiz As Boolean) As CellStyle
            Dim s As New CellStyle(_grid, name, basadoEn)
            s.raiz = raiz
            _estilos(name) = s
            Return s
        End Function

        Public Function Add(ByVal name As String, ByVal basedOn As String) As CellStyle
            Dim padre As CellStyle = Item(basedOn)
            If padre Is Nothing Then padre = Normal
            Dim s As CellStyle = Item(name)
            If s Is Nothing OrElse s.raiz Then Return Nuevo(name, padre, False)
            s.basadoEn = padre
            Return s
        End Function

        ''' <summary>The style of that name, or Nothing when the grid has none.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                Dim s As CellStyle = Nothing
                If name IsNot Nothing AndAlso _estilos.TryGetValue(name, s) Then Return s
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Normal() As CellStyle
            Get
                Return _estilos("Normal")
            End Get
        End Property

        Public ReadOnly Property Fixed() As CellStyle
            Get
                Return _estilos("Fixed")
            End Get
        End Property

        Public ReadOnly Property Focus() As CellStyle
            Get
                Return _estilos("Focus")
            End Get
        End Property

        Public ReadOnly Property Editor() As CellStyle
            Get
                Return _estilos("Editor")
            End Get
        End Property

        Friend ReadOnly Property Highlight() As CellStyle
            Get
                Return _estilos("Highlight")
            End Get
        End Property
    End Class
#End Region

#Region "Filas"
    ''' <summary>What a row and a column have in common (the code keeps a row in a RowCol).</summary>
    Public MustInherit Class RowCol
        Public MustOverride Property Selected() As Boolean
    End Class

    Public Class Row
        Inherits RowCol
        Friend grid As C1FlexGrid
        Friend datos As New Dictionary(Of Column, Object)
        Friend estilos As New Dictionary(Of Column, CellStyle)
        Friend alto As Integer = -1
        Private _selected, _allowMerging As Boolean

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Public ReadOnly Property Index() As Integer
            Get
                Return grid.Rows.lista.IndexOf(Me)
            End Get
        End Property

        Public Overrides Property Selected() As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                If _selected <> value Then
                    _selected = value
                    grid.Invalidate()
                End If
            End Set
        End Property

        Public Property AllowMerging() As Boolean
            Get
                Return _allowMerging
            End Get
            Set(ByVal value As Boolean)
                _allowMerging = value
                grid.Invalidate()
            End Set
        End Property

        Public Property Height() As Integer
            Get
                If alto < 0 Then Return grid.Rows.DefaultSize
                Return alto
            End Get
            Set(ByVal value As Integer)
                alto = value
                grid.CambioDisposicion()
            End Set
        End Property

        ''' <summary>Top edge of the row in the grid's client coordinates (scrolling included).</summary>
        Public ReadOnly Property Top() As Integer
            Get
                Return grid.YFila(Index)
            End Get
        End Property

        Public ReadOnly Property Bottom() As Integer
            Get
                Return grid.YFila(Index) + Height
            End Get
        End Property

        Public Sub Clear()
            Clear(ClearFlags.All)
        End Sub

        Public Sub Clear(ByVal flags As ClearFlags)
            If (flags And ClearFlags.Content) <> 0 Then datos.Clear()
            If (flags And ClearFlags.Style) <> 0 Then estilos.Clear()
            grid.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' The grid's rows. Rows 0 to Fixed - 1 are the heading rows. Selected gives the rows whose
    ''' Selected flag is set.
    ''' </summary>
    Public Class RowCollection
        Implements IEnumerable
        Friend lista As New List(Of Row)
        Private _grid As C1FlexGrid
        Private _fixed As Integer = 1
        Private _defaultSize As Integer = 18
        Private _vista As Boolean

        Friend Sub New(ByVal grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Property Count() As Integer
            Get
                Return lista.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                If _vista OrElse value = lista.Count Then Exit Property
                Do While lista.Count < value
                    lista.Add(New Row(_grid))
                Loop
                If lista.Count > value Then lista.RemoveRange(value, lista.Count - value)
                _grid.CambioFilas()
            End Set
        End Property

        Public Property Fixed() As Integer
            Get
                Return _fixed
            End Get
            Set(ByVal value As Integer)
                _fixed = Math.Max(0, value)
                If Count < _fixed Then Count = _fixed
                _grid.CambioFilas()
            End Set
        End Property

        Public Property DefaultSize() As Integer
            Get
                Return _defaultSize
            End Get
            Set(ByVal value As Integer)
                _defaultSize = value
                _grid.CambioDisposicion()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return lista(index)
            End Get
        End Property

        Public ReadOnly Property Selected() As RowCollection
            Get
                Dim sel As New RowCollection(_grid)
                sel._vista = True
                For Each r As Row In lista
                    If r.Selected Then sel.lista.Add(r)
                Next
                Return sel
            End Get
        End Property

        Public Function Insert(ByVal index As Integer) As Row
            Dim r As New Row(_grid)
            lista.Insert(index, r)
            _grid.CambioFilas()
            ' The cursor stays on its row, which moves down (RowColChange follows).
            If _grid.Row >= index Then _grid.Row = _grid.Row + 1
            Return r
        End Function

        Public Sub Remove(ByVal index As Integer)
            lista.RemoveAt(index)
            _grid.CambioFilas()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lista.GetEnumerator()
        End Function
    End Class
#End Region

#Region "Columnas"
    Public Class Column
        Inherits RowCol
        Friend grid As C1FlexGrid
        Private _name As String = ""
        Private _caption As String = ""
        Friend ancho As Integer = -1
        Private _visible As Boolean = True
        Private _dataType As Type
        Private _format As String = ""
        Private _allowEditing As Boolean = True
        Private _allowMerging, _selected As Boolean
        Private _textAlign As TextAlignEnum = TextAlignEnum.GeneralCenter
        Private _style, _styleFixed As CellStyle

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Public ReadOnly Property Index() As Integer
            Get
                Return grid.Cols.lista.IndexOf(Me)
            End Get
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = If(value, "")
            End Set
        End Property

        ''' <summary>The text of heading row 0 over this column.</summary>
        Public Property Caption() As String
            Get
                Return _caption
            End Get
            Set(ByVal value As String)
                _caption = If(value, "")
                If grid.Rows.Count > 0 AndAlso grid.Rows.Fixed > 0 Then grid.Rows(0).datos.Remove(Me)
                grid.Invalidate()
            End Set
        End Property

        Public Property Width() As Integer
            Get
                If ancho < 0 Then Return grid.Cols.DefaultSize
                Return ancho
            End Get
            Set(ByVal value As Integer)
                ancho = value
                grid.CambioDisposicion()
            End Set
        End Property

        ''' <summary>Width on screen: 0 for a hidden column.</summary>
        Public ReadOnly Property WidthDisplay() As Integer
            Get
                If Not _visible Then Return 0
                Return Width
            End Get
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                If _visible <> value Then
                    _visible = value
                    grid.CambioDisposicion()
                End If
            End Set
        End Property

        Public Property DataType() As Type
            Get
                Return _dataType
            End Get
            Set(ByVal value As Type)
                _dataType = value
            End Set
        End Property

        Public Property Format() As String
            Get
                Return _format
            End Get
            Set(ByVal value As String)
                _format = If(value, "")
                grid.Invalidate()
            End Set
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return _allowEditing
            End Get
            Set(ByVal value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property AllowMerging() As Boolean
            Get
                Return _allowMerging
            End Get
            Set(ByVal value As Boolean)
                _allowMerging = value
                grid.Invalidate()
            End Set
        End Property

        Public Overrides Property Selected() As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                _selected = value
                grid.Invalidate()
            End Set
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                Return _textAlign
            End Get
            Set(ByVal value As TextAlignEnum)
                _textAlign = value
                grid.Invalidate()
            End Set
        End Property

        ''' <summary>Style of this column's data cells (made on first use).</summary>
        Public ReadOnly Property Style() As CellStyle
            Get
                If _style Is Nothing Then _style = New CellStyle(grid, "", Nothing)
                Return _style
            End Get
        End Property

        ''' <summary>Style of this column's heading cells (made on first use).</summary>
        Public ReadOnly Property StyleFixed() As CellStyle
            Get
                If _styleFixed Is Nothing Then _styleFixed = New CellStyle(grid, "", Nothing)
                Return _styleFixed
            End Get
        End Property

        Friend ReadOnly Property EstiloSiExiste(ByVal fijo As Boolean) As CellStyle
            Get
                Return If(fijo, _styleFixed, _style)
            End Get
        End Property

        ''' <summary>Left edge in the grid's client coordinates (scrolling included).</summary>
        Public ReadOnly Property Left() As Integer
            Get
                Return grid.XCol(Index)
            End Get
        End Property

        Public ReadOnly Property Right() As Integer
            Get
                Return grid.XCol(Index) + WidthDisplay
            End Get
        End Property
    End Class

    Public Class ColumnCollection
        Implements IEnumerable
        Friend lista As New List(Of Column)
        Private _grid As C1FlexGrid
        Private _fixed As Integer = 1
        Private _defaultSize As Integer = 75

        Friend Sub New(ByVal grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Property Count() As Integer
            Get
                Return lista.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                Do While lista.Count < value
                    lista.Add(New Column(_grid))
                Loop
                Do While lista.Count > value
                    Quitar(lista(lista.Count - 1))
                Loop
                _grid.CambioColumnas()
            End Set
        End Property

        Private Sub Quitar(ByVal c As Column)
            lista.Remove(c)
            For Each r As Row In _grid.Rows.lista
                r.datos.Remove(c)
                r.estilos.Remove(c)
            Next
        End Sub

        Public Property Fixed() As Integer
            Get
                Return _fixed
            End Get
            Set(ByVal value As Integer)
                _fixed = Math.Max(0, value)
                If Count < _fixed Then Count = _fixed
                _grid.CambioColumnas()
            End Set
        End Property

        Public Property DefaultSize() As Integer
            Get
                Return _defaultSize
            End Get
            Set(ByVal value As Integer)
                _defaultSize = value
                _grid.CambioDisposicion()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return lista(index)
            End Get
        End Property

        ''' <summary>The column of that name (case ignored), or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Column
            Get
                For Each c As Column In lista
                    If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                Return Nothing
            End Get
        End Property

        Public Function Add() As Column
            Dim c As New Column(_grid)
            lista.Add(c)
            _grid.CambioColumnas()
            Return c
        End Function

        Friend Sub Mover(ByVal desde As Integer, ByVal hasta As Integer)
            Dim c As Column = lista(desde)
            lista.RemoveAt(desde)
            lista.Insert(hasta, c)
            _grid.CambioColumnas()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lista.GetEnumerator()
        End Function
    End Class
#End Region

End Namespace
