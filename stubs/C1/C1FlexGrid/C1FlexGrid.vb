' Stands in for the ComponentOne controls: the FlexGrid, shown through a DataGridView.
Imports System.Data

Namespace C1.Win.C1FlexGrid
    ''' <summary>
    ''' A grid addressed as (row, col) where row 0 is the header row and the first Cols.Fixed columns
    ''' are fixed columns (one by default). Bound data fills columns from Cols.Fixed on and rows from 1.
    ''' The cells live in an unbound DataGridView: grid row r is view row r - 1, the header row is the
    ''' view's column headers.
    ''' </summary>
    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly View As New DataGridView With {
            .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False, .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize,
            .SelectionMode = DataGridViewSelectionMode.CellSelect}
        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private _dataSource As Object
        Private _columnInfo As String = ""
        Private _allowEditing As Boolean = True
        Private _extendLastCol As Boolean
        Private _selectionMode As SelectionModeEnum
        Private _borderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.FixedSingle
        Private _autoClipboard As Boolean
        Private hoverRow As Integer = -1, hoverCol As Integer = -1

        Public Sub New()
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            View.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable
            Controls.Add(View)
            _cols.Count = 10
            _rows.Count = 50
            AddHandler View.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler View.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler View.CurrentCellDirtyStateChanged,
                Sub(s, e)
                    ' Check boxes commit at once, so Item reads a tick straight away.
                    If TypeOf View.CurrentCell Is DataGridViewCheckBoxCell Then View.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End Sub
            AddHandler View.CellFormatting, AddressOf FormatCell
            AddHandler View.CellPainting, AddressOf PaintCell
            AddHandler View.Enter, Sub(s, e) View.Invalidate()
            AddHandler View.Leave, Sub(s, e) View.Invalidate()
            AddHandler View.CellMouseEnter, Sub(s, e) SetHover(e.RowIndex, e.ColumnIndex)
            AddHandler View.MouseLeave, Sub(s, e) SetHover(-1, -1)
        End Sub

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        ''' <summary>The value of a cell; row 0 is the column's caption.</summary>
        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                If row = 0 Then Return View.Columns(col).HeaderText
                Return View.Rows(row - 1).Cells(col).Value
            End Get
            Set(value As Object)
                If row = 0 Then
                    View.Columns(col).HeaderText = If(value Is Nothing, "", value.ToString())
                Else
                    View.Rows(row - 1).Cells(col).Value = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A DataTable, DataView, list or other bindable source. Its rows and columns are copied into
        ''' the grid: one column per field from Cols.Fixed on, one row per record from row 1 on.
        ''' Nothing leaves only the header row.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Bind()
            End Set
        End Property

        Private Sub Bind()
            View.Rows.Clear()
            If _dataSource Is Nothing Then Return
            Dim list = ListBindingHelper.GetList(_dataSource)
            Dim props = ListBindingHelper.GetListItemProperties(list)
            Dim fixedCols = _cols.Fixed
            _cols.Count = fixedCols + props.Count
            For i = 0 To props.Count - 1
                Dim col = _cols(fixedCols + i)
                col.DataType = If(Nullable.GetUnderlyingType(props(i).PropertyType), props(i).PropertyType)
                col.Caption = props(i).DisplayName
            Next
            Dim newRows As New List(Of DataGridViewRow)
            Dim values(_cols.Count - 1) As Object
            For Each record In CType(list, IEnumerable)
                For i = 0 To props.Count - 1
                    values(fixedCols + i) = props(i).GetValue(record)
                Next
                Dim r = CType(View.RowTemplate.Clone(), DataGridViewRow)
                r.CreateCells(View, values)
                newRows.Add(r)
            Next
            View.Rows.AddRange(newRows.ToArray())
            If AutoResize Then AutoSizeCols()
        End Sub

        ''' <summary>
        ''' The column layout: "count,fixed,...,Columns:" followed by tab-separated "index{Key:Value;...}"
        ''' entries. AllowEditing, Visible, Caption and a Style holding DataType and TextAlign are applied.
        ''' </summary>
        Public Property ColumnInfo As String
            Get
                Return _columnInfo
            End Get
            Set(value As String)
                _columnInfo = If(value, "")
                Dim k = _columnInfo.IndexOf("Columns:", StringComparison.Ordinal)
                Dim head = If(k < 0, _columnInfo, _columnInfo.Substring(0, k)).Split(","c)
                Dim n As Integer
                If head.Length > 1 AndAlso Integer.TryParse(head(0), n) Then
                    _cols.Count = n
                    _cols.Fixed = CInt(head(1))
                End If
                If k < 0 Then Return
                For Each entry In _columnInfo.Substring(k + 8).Split({vbTab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim b = entry.IndexOf("{"c), e = entry.LastIndexOf("}"c)
                    If b < 1 OrElse e < b OrElse Not Integer.TryParse(entry.Substring(0, b), n) OrElse n >= _cols.Count Then Continue For
                    Dim col = _cols(n)
                    For Each kv In Pairs(entry.Substring(b + 1, e - b - 1))
                        Select Case kv.Key
                            Case "AllowEditing" : col.AllowEditing = CBool(kv.Value)
                            Case "Visible" : col.Visible = CBool(kv.Value)
                            Case "Caption" : col.Caption = kv.Value
                            Case "Style"
                                For Each st In Pairs(kv.Value)
                                    Dim align As TextAlignEnum
                                    If st.Key = "DataType" Then
                                        col.DataType = Type.GetType(st.Value)
                                    ElseIf st.Key = "TextAlign" AndAlso [Enum].TryParse(st.Value, align) Then
                                        col.TextAlign = align
                                    End If
                                Next
                        End Select
                    Next
                Next
            End Set
        End Property

        ''' <summary>Splits "Key:Value;Key:"quoted;value";" into pairs, keeping quoted parts whole.</summary>
        Private Shared Function Pairs(text As String) As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            Dim parts As New List(Of String), current As New Text.StringBuilder(), quoted = False
            For Each ch In text
                If ch = """"c Then
                    quoted = Not quoted
                ElseIf ch = ";"c AndAlso Not quoted Then
                    parts.Add(current.ToString()) : current.Clear()
                Else
                    current.Append(ch)
                End If
            Next
            parts.Add(current.ToString())
            For Each p In parts
                Dim c = p.IndexOf(":"c)
                If c > 0 Then result.Add(New KeyValuePair(Of String, String)(p.Substring(0, c).Trim(), p.Substring(c + 1)))
            Next
            Return result
        End Function

        ''' <summary>False makes every cell read-only; True leaves it to each column's AllowEditing.</summary>
        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
                For Each c As Column In _cols
                    c.ApplyEditing()
                Next
            End Set
        End Property

        ''' <summary>Makes the last visible column fill the grid's remaining width.</summary>
        Public Property ExtendLastCol As Boolean
            Get
                Return _extendLastCol
            End Get
            Set(value As Boolean)
                _extendLastCol = value
                ApplyWidths()
            End Set
        End Property

        ''' <summary>Sizes the columns to their contents each time data is bound.</summary>
        Public Property AutoResize As Boolean

        Public Property SelectionMode As SelectionModeEnum
            Get
                Return _selectionMode
            End Get
            Set(value As SelectionModeEnum)
                _selectionMode = value
                View.SelectionMode = If(value = SelectionModeEnum.Row, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            End Set
        End Property

        Public Property FocusRect As FocusRectEnum = FocusRectEnum.Light
        Public Property HighLight As HighLightEnum = HighLightEnum.Always
        Public Property HoverMode As HoverMode

        ''' <summary>Kept as set; the grid draws no sort or filter glyphs of its own.</summary>
        Public Property IconsStyle As IconsStyle
        ''' <summary>Kept as set; the grid offers no filter editor.</summary>
        Public Property AllowFiltering As Boolean
        ''' <summary>Kept as set; column headers have no context menu.</summary>
        Public Property ColumnContextMenuEnabled As Boolean
        ''' <summary>Kept as set; the grid has no outline tree.</summary>
        Public ReadOnly Property Tree As New GridTree()

        ''' <summary>Ctrl+C copies the selected cells.</summary>
        Public Property AutoClipboard As Boolean
            Get
                Return _autoClipboard
            End Get
            Set(value As Boolean)
                _autoClipboard = value
                View.ClipboardCopyMode = If(value, DataGridViewClipboardCopyMode.EnableWithoutHeaderText, DataGridViewClipboardCopyMode.Disable)
            End Set
        End Property

        ''' <summary>Shows a cell's full text in a tip when it does not fit.</summary>
        Public Property ShowCellLabels As Boolean
            Get
                Return View.ShowCellToolTips
            End Get
            Set(value As Boolean)
                View.ShowCellToolTips = value
            End Set
        End Property

        Public Property ShowThemedHeaders As ShowThemedHeadersEnum
            Get
                Return If(View.EnableHeadersVisualStyles, ShowThemedHeadersEnum.Columns, ShowThemedHeadersEnum.None)
            End Get
            Set(value As ShowThemedHeadersEnum)
                View.EnableHeadersVisualStyles = value <> ShowThemedHeadersEnum.None
            End Set
        End Property

        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                _borderStyle = value
                View.BorderStyle = If(value = Util.BaseControls.BorderStyleEnum.None, Windows.Forms.BorderStyle.None,
                    If(value = Util.BaseControls.BorderStyleEnum.Light3D, Windows.Forms.BorderStyle.Fixed3D, Windows.Forms.BorderStyle.FixedSingle))
            End Set
        End Property

        ''' <summary>The selected visible cells as one range; row -1 when nothing is selected.</summary>
        Public ReadOnly Property Selection As CellRange
            Get
                Dim cells = View.SelectedCells.Cast(Of DataGridViewCell)().Where(Function(c) c.OwningColumn.Visible).ToList()
                If cells.Count = 0 Then
                    Dim cur = View.CurrentCell
                    If cur Is Nothing Then Return New CellRange(-1, -1, -1, -1)
                    Return New CellRange(cur.RowIndex + 1, cur.ColumnIndex, cur.RowIndex + 1, cur.ColumnIndex)
                End If
                Dim r1 = Integer.MaxValue, c1 = Integer.MaxValue, r2 = -1, c2 = -1
                For Each cell As DataGridViewCell In cells
                    r1 = Math.Min(r1, cell.RowIndex + 1) : r2 = Math.Max(r2, cell.RowIndex + 1)
                    c1 = Math.Min(c1, cell.ColumnIndex) : c2 = Math.Max(c2, cell.ColumnIndex)
                Next
                Return New CellRange(r1, c1, r2, c2)
            End Get
        End Property

        Public Function GetCellRange(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As CellRange
            Return New CellRange(r1, c1, r2, c2)
        End Function

        ''' <summary>Selects the cells of a range (header row excluded), makes its first cell current and, with show, scrolls to it.</summary>
        Public Overloads Sub [Select](range As CellRange, show As Boolean)
            Dim top = Math.Max(1, Math.Min(range.r1, range.r2)), bottom = Math.Min(Rows.Count - 1, Math.Max(range.r1, range.r2))
            Dim left = Math.Max(0, Math.Min(range.c1, range.c2)), right = Math.Min(Cols.Count - 1, Math.Max(range.c1, range.c2))
            View.ClearSelection()
            If top > bottom OrElse left > right Then Return
            Dim first = Enumerable.Range(left, right - left + 1).Where(Function(c) View.Columns(c).Visible).DefaultIfEmpty(-1).First()
            If first < 0 Then Return
            View.CurrentCell = View.Rows(top - 1).Cells(first)
            For r = top To bottom
                For c = left To right
                    If View.Columns(c).Visible Then View.Rows(r - 1).Cells(c).Selected = True
                Next
            Next
            If show Then View.FirstDisplayedScrollingRowIndex = top - 1
        End Sub

        ''' <summary>Sets each row's height to fit its contents.</summary>
        Public Sub AutoSizeRows()
            View.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
        End Sub

        ''' <summary>Sets each column's width to fit its contents, except columns that fill the width.</summary>
        Public Sub AutoSizeCols()
            For Each c As DataGridViewColumn In View.Columns
                If c.Visible AndAlso c.AutoSizeMode <> DataGridViewAutoSizeColumnMode.Fill Then View.AutoResizeColumn(c.Index, DataGridViewAutoSizeColumnMode.AllCells)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            CType(View, ISupportInitialize).BeginInit()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            CType(View, ISupportInitialize).EndInit()
        End Sub

        ''' <summary>Star widths fill the remaining width by weight; with ExtendLastCol the last visible column fills too.</summary>
        Friend Sub ApplyWidths()
            Dim last = _cols.Cast(Of Column)().LastOrDefault(Function(c) c.Visible)
            For Each c As Column In _cols
                Dim weight = c.StarWeight
                If weight = 0 AndAlso _extendLastCol AndAlso c Is last Then weight = 1
                c.ViewColumn.AutoSizeMode = If(weight > 0, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet)
                If weight > 0 Then c.ViewColumn.FillWeight = weight
            Next
        End Sub

        Private Sub SetHover(row As Integer, col As Integer)
            If HoverMode = HoverMode.None OrElse (row = hoverRow AndAlso col = hoverCol) Then Return
            hoverRow = row : hoverCol = col
            View.Invalidate()
        End Sub

        ''' <summary>Fixed columns take the header colours; hover and focus-dependent highlighting are applied here.</summary>
        Private Sub FormatCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 Then Return
            If e.ColumnIndex < _cols.Fixed Then
                e.CellStyle.BackColor = View.ColumnHeadersDefaultCellStyle.BackColor
                e.CellStyle.ForeColor = View.ColumnHeadersDefaultCellStyle.ForeColor
            ElseIf e.RowIndex = hoverRow AndAlso (HoverMode = HoverMode.Row OrElse e.ColumnIndex = hoverCol) AndAlso HoverMode <> HoverMode.None Then
                e.CellStyle.BackColor = ControlPaint.Light(SystemColors.Highlight, 1.6F)
            End If
            If HighLight = HighLightEnum.Never OrElse (HighLight = HighLightEnum.WithFocus AndAlso Not View.ContainsFocus) Then
                e.CellStyle.SelectionBackColor = e.CellStyle.BackColor
                e.CellStyle.SelectionForeColor = e.CellStyle.ForeColor
            End If
        End Sub

        Private Sub PaintCell(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If FocusRect = FocusRectEnum.None AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.Focus)
                e.Handled = True
            End If
        End Sub
    End Class

    ''' <summary>A block of cells from (r1, c1) to (r2, c2).</summary>
    Public Structure CellRange
        Public r1, c1, r2, c2 As Integer

        Public Sub New(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            Me.r1 = r1 : Me.c1 = c1 : Me.r2 = r2 : Me.c2 = c2
        End Sub

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property
    End Structure

    ''' <summary>Outline settings of the grid.</summary>
    Public Class GridTree
        Public Property LineColor As Color = SystemColors.ControlDark
    End Class
End Namespace
