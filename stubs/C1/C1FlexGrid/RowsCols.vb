' Stands in for the ComponentOne controls: the FlexGrid's rows and columns.
Namespace C1.Win.C1FlexGrid
    ''' <summary>The grid's rows; row 0 is the header row, so Count is the number of data rows plus one.</summary>
    Public Class RowCollection
        Implements IEnumerable

        Private ReadOnly grid As C1FlexGrid

        Friend Sub New(grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Public Property Count As Integer
            Get
                Return grid.View.Rows.Count + 1
            End Get
            Set(value As Integer)
                Dim rows = grid.View.Rows, wanted = Math.Max(0, value - 1)
                If wanted = 0 Then rows.Clear()
                While rows.Count > wanted
                    rows.RemoveAt(rows.Count - 1)
                End While
                If rows.Count < wanted AndAlso grid.View.ColumnCount > 0 Then rows.Add(wanted - rows.Count)
            End Set
        End Property

        ''' <summary>The height of the data rows, in pixels.</summary>
        Public Property DefaultSize As Integer
            Get
                Return grid.View.RowTemplate.Height
            End Get
            Set(value As Integer)
                ' Setting this resizes every existing row, including any given its own height,
                ' whereas in the ComponentOne grid DefaultSize applies only to rows that have no
                ' custom height.
                grid.View.RowTemplate.Height = value
                For Each r As DataGridViewRow In grid.View.Rows
                    r.Height = value
                Next
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                ' Any index is accepted here, and an out-of-range one fails only when a cell is
                ' read or written, while the ComponentOne grid rejects it as soon as the row is
                ' requested.
                Return New Row(grid, index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Row(grid, i)).GetEnumerator()
        End Function
    End Class

    ''' <summary>One row of the grid; its cells are read and written through Item(col).</summary>
    Public Class Row
        Private ReadOnly grid As C1FlexGrid

        Friend Sub New(grid As C1FlexGrid, index As Integer)
            Me.grid = grid
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer

        Default Public Property Item(col As Integer) As Object
            Get
                Return grid(Index, col)
            End Get
            Set(value As Object)
                grid(Index, col) = value
            End Set
        End Property
    End Class

    ''' <summary>The grid's columns; the first Fixed of them are fixed columns.</summary>
    Public Class ColumnCollection
        Implements IEnumerable

        Private ReadOnly grid As C1FlexGrid
        Private ReadOnly list As New List(Of Column)
        Private _fixed As Integer = 1
        Private Const FixedWidth As Integer = 22

        Friend Sub New(grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Public Property Count As Integer
            Get
                Return list.Count
            End Get
            Set(value As Integer)
                While list.Count > Math.Max(0, value)
                    grid.View.Columns.RemoveAt(list.Count - 1)
                    list.RemoveAt(list.Count - 1)
                End While
                While list.Count < value
                    Dim c As New Column(grid, New DataGridViewTextBoxColumn())
                    list.Add(c)
                    grid.View.Columns.Add(c.ViewColumn)
                    c.ApplyEditing()
                    c.ApplyAlignment()
                End While
                Fixed = _fixed
                grid.ApplyWidths()
            End Set
        End Property

        ''' <summary>How many leading columns are fixed: frozen when scrolling and drawn in the header colours.</summary>
        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                _fixed = Math.Max(0, value)
                For i = list.Count - 1 To 0 Step -1
                    Dim col = list(i).ViewColumn
                    ' A column that becomes fixed gets the narrow width of a row-marker column.
                    If i < _fixed AndAlso Not col.Frozen Then col.Width = FixedWidth
                    col.Frozen = i < _fixed
                Next
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return list(index)
            End Get
        End Property

        Friend Function IndexOf(c As Column) As Integer
            Return list.IndexOf(c)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    ''' <summary>One column of the grid. A Boolean DataType shows check boxes.</summary>
    Public Class Column
        Private ReadOnly grid As C1FlexGrid
        Friend ViewColumn As DataGridViewColumn
        Private _starWidth As String = ""
        Private _textAlign As TextAlignEnum = TextAlignEnum.GeneralCenter
        Private _allowEditing As Boolean = True
        Private _dataType As Type = GetType(String)

        Friend Sub New(grid As C1FlexGrid, viewColumn As DataGridViewColumn)
            Me.grid = grid
            Me.ViewColumn = viewColumn
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return grid.Cols.IndexOf(Me)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return ViewColumn.Visible
            End Get
            Set(value As Boolean)
                ViewColumn.Visible = value
                grid.ApplyWidths()
            End Set
        End Property

        ''' <summary>"n*" (or "*") makes the column share the spare width with weight n; "" gives it a fixed width.</summary>
        Public Property StarWidth As String
            Get
                Return _starWidth
            End Get
            Set(value As String)
                _starWidth = If(value, "").Trim()
                grid.ApplyWidths()
            End Set
        End Property

        Friend ReadOnly Property StarWeight As Single
            Get
                If Not _starWidth.EndsWith("*") Then Return 0
                Dim w As Single
                If _starWidth = "*" Then Return 1
                Return If(Single.TryParse(_starWidth.TrimEnd("*"c), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, w) AndAlso w > 0, w, 0)
            End Get
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return _textAlign
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value
                ApplyAlignment()
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
                ApplyEditing()
            End Set
        End Property

        ''' <summary>The type of the column's values; switching to or from Boolean swaps text cells for check boxes.</summary>
        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(value As Type)
                _dataType = If(value, GetType(String))
                Dim wantCheck = _dataType Is GetType(Boolean)
                If wantCheck <> (TypeOf ViewColumn Is DataGridViewCheckBoxColumn) Then
                    Dim i = Index
                    Dim old = ViewColumn
                    ViewColumn = If(wantCheck, CType(New DataGridViewCheckBoxColumn(), DataGridViewColumn), New DataGridViewTextBoxColumn())
                    ViewColumn.HeaderText = old.HeaderText
                    ViewColumn.Visible = old.Visible
                    grid.View.Columns.RemoveAt(i)
                    grid.View.Columns.Insert(i, ViewColumn)
                    grid.Cols.Fixed = grid.Cols.Fixed
                    ApplyEditing()
                    grid.ApplyWidths()
                End If
                ViewColumn.ValueType = _dataType
                ApplyAlignment()
            End Set
        End Property

        Friend Property Caption As String
            Get
                Return ViewColumn.HeaderText
            End Get
            Set(value As String)
                ViewColumn.HeaderText = value
            End Set
        End Property

        Friend Sub ApplyEditing()
            ViewColumn.ReadOnly = Not (_allowEditing AndAlso grid.AllowEditing)
        End Sub

        Friend Sub ApplyAlignment()
            Dim numeric = Type.GetTypeCode(_dataType) >= TypeCode.SByte AndAlso Type.GetTypeCode(_dataType) <= TypeCode.Decimal
            ViewColumn.DefaultCellStyle.Alignment = If(_textAlign = TextAlignEnum.CenterCenter, DataGridViewContentAlignment.MiddleCenter,
                If(_textAlign = TextAlignEnum.RightCenter OrElse (_textAlign = TextAlignEnum.GeneralCenter AndAlso numeric),
                   DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.MiddleLeft))
        End Sub
    End Class
End Namespace
