' Stand-in for the spreadsheet control of the outside ElTabelle grid (GrapeCity.Win.ElTabelleSheet.Sheet):
' the sheet keeps its cells, rows and columns itself and shows them in a DataGridView that fills it.
' Events are raised for what the user does (typing, choosing, clicking, selecting, resizing);
' a value set from code that changes a cell raises ValueChanging and ValueChanged too (the handlers
' skip those writes by the sheet's Reentrant or their own flags), except while Data loads; CellNotify
' (ValueChanged) stays the user's edit of the active cell, whose editor its handlers read.
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelleSheet.Editors

''' <summary>
''' Keeps rows, columns and cells as the sheet's own model and mirrors them into the docked
''' DataGridView: the Refresh methods write to the grid while CanShow holds and otherwise mark the
''' sheet dirty, so RebuildGrid redraws it whole once EndUpdate, EndInit or Redraw allows. While the
''' sheet writes to the grid it sets _syncing, which the grid's validating, current-cell, selection
''' and resize handlers check so they stay silent. A user's edit goes from CellBeginEdit, or
''' OpenCombo for combo cells, through CellValidating or CloseCombo into StoreValue with _userAction
''' set, so ValueChanging fires even for an unchanged value and ValueChanged adds CellNotify.
''' </summary>
<DesignerCategory("Code")>
Public Class Sheet
    Inherits System.Windows.Forms.Control
    Implements ISupportInitialize

    ''' <summary>The DataGridView that shows the sheet; it hands keys and mouse events to the sheet.</summary>
    Friend Class Grid
        Inherits DataGridView

        Private ReadOnly _owner As Sheet

        Friend Sub New(ByVal owner As Sheet)
            _owner = owner
            DoubleBuffered = True
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If _owner.ProcessSheetKey(keyData) Then Return True
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ''' <summary>Mono's first row shown (Nothing on other runtimes).</summary>
        Private Shared ReadOnly FirstRowField As Reflection.FieldInfo = GetType(DataGridView).GetField("first_row_index", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        ''' <summary>
        ''' Mono's DataGridView scrolls to a new current cell by counting rows and heights with the hidden rows in,
        ''' so where most rows are hidden it scrolls the shown ones out of sight. After the move the rows are
        ''' scrolled again by the shown rows only, from the first row shown before it.
        ''' </summary>
        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
            Dim first As Integer = If(FirstRowField Is Nothing, -1, CInt(FirstRowField.GetValue(Me)))
            Dim moved As Boolean = MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
            If moved AndAlso first >= 0 AndAlso rowIndex >= 0 AndAlso IsHandleCreated Then BeginInvoke(New Action(Sub() ScrollShownRows(first, rowIndex)))
            Return moved
        End Function

        Private Sub ScrollShownRows(ByVal first As Integer, ByVal current As Integer)
            If current >= RowCount OrElse Not Rows(current).Visible Then Return
            Dim shown As List(Of Integer) = Enumerable.Range(0, RowCount).Where(Function(i) Rows(i).Visible).ToList()
            Dim height As Func(Of Integer, Integer, Integer) = Function(from, count) shown.Skip(from).Take(count).Sum(Function(i) Rows(i).Height)
            Dim view As Integer = ClientSize.Height - If(ColumnHeadersVisible, ColumnHeadersHeight, 0) - If(HorizontalScrollBar.Visible, HorizontalScrollBar.Height, 0)
            Dim at As Integer = shown.IndexOf(current)
            Dim top As Integer = shown.FindIndex(Function(i) i >= Math.Min(first, current))
            ' Down until the current row fits, up while the rows below leave room.
            While top < at AndAlso height(top, at - top + 1) > view
                top += 1
            End While
            While top > 0 AndAlso height(top - 1, shown.Count) <= view
                top -= 1
            End While
            FirstRowField.SetValue(Me, shown(top))
            VerticalScrollBar.Value = Math.Max(VerticalScrollBar.Minimum, Math.Min(VerticalScrollBar.Maximum, height(0, top)))
            Invalidate()
        End Sub
    End Class

    Private WithEvents _grid As Grid
    Private ReadOnly _rows As New Rows()
    Private ReadOnly _columns As New Columns()
    Private ReadOnly _columnHeaders As Headers
    Private ReadOnly _rowHeaders As Headers
    Private ReadOnly _cornerHeaders As Headers
    Private ReadOnly _shortCuts As New ShortCutCollection()
    Private ReadOnly _merges As New List(Of Range)
    Friend ReadOnly DefaultEditor As GridEditor = New TextEditor()

    Private _data As SheetData
    Private _active As Position = Position.Empty
    Private _cellPosition As Position = Position.Empty
    Private _suspend As Integer
    Private _redraw As Boolean = True
    Private _dirty As Boolean
    Private _syncing As Boolean
    Private _userAction As Boolean
    Private _loading As Boolean
    Private _editingCell As Cell
    ''' <summary>The drop-down shown over a combo cell while it is edited.</summary>
    Private WithEvents _combo As ComboBox
    Private _comboOpen As Boolean
    Private _dragStart As Point = Point.Empty

    Public Sub New()
        _columnHeaders = New Headers(Me, HeaderKind.Column)
        _rowHeaders = New Headers(Me, HeaderKind.Row)
        _cornerHeaders = New Headers(Me, HeaderKind.Corner)
        _grid = New Grid(Me)
        _grid.Dock = DockStyle.Fill
        _grid.AllowUserToAddRows = False
        _grid.AllowUserToDeleteRows = False
        _grid.AllowUserToOrderColumns = False
        _grid.AllowUserToResizeRows = True
        _grid.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        _grid.SelectionMode = DataGridViewSelectionMode.CellSelect
        _grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        _grid.RowHeadersWidth = 60
        _grid.BackgroundColor = SystemColors.Window
        _combo = New ComboBox()
        _combo.DropDownStyle = ComboBoxStyle.DropDownList
        _combo.Visible = False
        _grid.Controls.Add(_combo)
        Controls.Add(_grid)
    End Sub

#Region "Structure"

    Public ReadOnly Property Rows As Rows
        Get
            Return _rows
        End Get
    End Property

    Public ReadOnly Property Columns As Columns
        Get
            Return _columns
        End Get
    End Property

    Public ReadOnly Property ColumnHeaders As Headers
        Get
            Return _columnHeaders
        End Get
    End Property

    Public ReadOnly Property RowHeaders As Headers
        Get
            Return _rowHeaders
        End Get
    End Property

    Public ReadOnly Property CornerHeaders As Headers
        Get
            Return _cornerHeaders
        End Get
    End Property

    Public ReadOnly Property ShortCuts As ShortCutCollection
        Get
            Return _shortCuts
        End Get
    End Property

    ''' <summary>The cell at (column, row).</summary>
    Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As Cell
        Get
            Return _rows(row).Cells(column)
        End Get
    End Property

    Public Property MaxColumns As Integer
        Get
            Return _columns.Count
        End Get
        Set(ByVal value As Integer)
            value = Math.Max(0, value)
            If value = _columns.Count Then Return
            While _columns.Count < value
                Dim column As New Column(Me)
                column.IndexValue = _columns.Count
                _columns.List.Add(column)
                For Each row As Row In _rows.List
                    row.Cells.Add(New Cell(Me, row, column))
                Next
            End While
            While _columns.Count > value
                _columns.List.RemoveAt(_columns.Count - 1)
                For Each row As Row In _rows.List
                    row.Cells.RemoveAt(row.Cells.Count - 1)
                Next
            End While
            RefreshAll()
        End Set
    End Property

    ''' <summary>Row count; new rows are empty and take the column defaults.</summary>
    Public Property MaxRows As Integer
        Get
            Return _rows.Count
        End Get
        Set(ByVal value As Integer)
            value = Math.Max(0, value)
            If value > _rows.Count Then
                InsertRow(_rows.Count, value - _rows.Count, False)
            ElseIf value < _rows.Count Then
                RemoveRow(value, _rows.Count - value, False)
            End If
        End Set
    End Property

    Private Function NewRow() As Row
        Dim row As New Row(Me)
        For Each column As Column In _columns.List
            row.Cells.Add(New Cell(Me, row, column))
        Next
        Return row
    End Function

    Private Sub Reindex()
        For i As Integer = 0 To _rows.Count - 1
            _rows.List(i).IndexValue = i
        Next
    End Sub

    ''' <summary>Inserts count empty rows before row. The Boolean is kept for the callers' signature.</summary>
    Public Sub InsertRow(ByVal row As Integer, ByVal count As Integer, ByVal flag As Boolean)
        row = Math.Max(0, Math.Min(row, _rows.Count))
        Dim added As New List(Of Row)
        For i As Integer = 1 To count
            added.Add(NewRow())
        Next
        _rows.List.InsertRange(row, added)
        Reindex()
        If CanShow() Then
            _syncing = True
            Try
                For i As Integer = 0 To added.Count - 1
                    _grid.Rows.Insert(row + i, 1)
                    SyncRow(added(i))
                Next
            Finally
                _syncing = False
            End Try
        Else
            _dirty = True
        End If
    End Sub

    Public Sub InsertRow(ByVal row As Integer, ByVal flag As Boolean)
        InsertRow(row, 1, flag)
    End Sub

    ''' <summary>Removes count rows from row on. The Boolean is kept for the callers' signature.</summary>
    Public Sub RemoveRow(ByVal row As Integer, ByVal count As Integer, ByVal flag As Boolean)
        If row < 0 OrElse row >= _rows.Count Then Return
        count = Math.Min(count, _rows.Count - row)
        If count <= 0 Then Return
        EndEditQuietly()
        _rows.List.RemoveRange(row, count)
        Reindex()
        If _active.Row >= _rows.Count Then _active = If(_rows.Count = 0, Position.Empty, New Position(Math.Max(0, _active.Column), _rows.Count - 1))
        If CanShow() Then
            _syncing = True
            Try
                For i As Integer = 1 To count
                    _grid.Rows.RemoveAt(row)
                Next
            Finally
                _syncing = False
            End Try
        Else
            _dirty = True
        End If
    End Sub

    ''' <summary>Stable sort of the rows by the keys in turn; rows carry their cells, Tag, looks and header captions.</summary>
    Public Sub Sort(ByVal items As SortItem())
        If items Is Nothing OrElse items.Length = 0 Then Return
        EndEditQuietly()
        Dim ordered As List(Of Row) = _rows.List.Select(Function(r, i) New With {.Row = r, .Index = i}).ToList() _
            .OrderBy(Function(x) x.Row, New RowComparer(items)).ThenBy(Function(x) x.Index).Select(Function(x) x.Row).ToList()
        _rows.List.Clear()
        _rows.List.AddRange(ordered)
        Reindex()
        RefreshAll()
    End Sub

    Private Class RowComparer
        Implements IComparer(Of Row)
        Private ReadOnly _items As SortItem()
        Public Sub New(ByVal items As SortItem())
            _items = items
        End Sub
        Public Function Compare(ByVal x As Row, ByVal y As Row) As Integer Implements IComparer(Of Row).Compare
            For Each item As SortItem In _items
                If item.Order = SortOrder.None Then Continue For
                Dim a As Object = x.Cells(item.Column).StoredValue
                Dim b As Object = y.Cells(item.Column).StoredValue
                Dim result As Integer
                If item.Comparer IsNot Nothing Then
                    result = item.Comparer.Compare(a, b)
                ElseIf a Is Nothing OrElse b Is Nothing Then
                    result = If(a Is Nothing, If(b Is Nothing, 0, -1), 1)
                ElseIf TypeOf a Is IComparable AndAlso a.GetType() Is b.GetType() Then
                    result = DirectCast(a, IComparable).CompareTo(b)
                Else
                    result = System.Collections.Comparer.Default.Compare(a.ToString(), b.ToString())
                End If
                If item.Order = SortOrder.Descending Then result = -result
                If result <> 0 Then Return result
            Next
            Return 0
        End Function
    End Class

    ''' <summary>Copies values (Value) and/or editors and Enabled (Format) of a block to another place.</summary>
    Public Sub Copy(ByVal source As Range, ByVal destination As Position, ByVal mode As DataTransferMode)
        Dim copies As New List(Of Tuple(Of Cell, Integer, Integer))
        For r As Integer = source.TopRow To Math.Min(source.BottomRow, _rows.Count - 1)
            For c As Integer = source.LeftColumn To Math.Min(source.RightColumn, _columns.Count - 1)
                copies.Add(Tuple.Create(Me(c, r), destination.Column + c - source.LeftColumn, destination.Row + r - source.TopRow))
            Next
        Next
        ' Read every source before writing, so overlapping blocks copy as they were.
        Dim snapshots As New List(Of Tuple(Of Cell, Integer, Integer))
        For Each entry In copies
            snapshots.Add(Tuple.Create(entry.Item1.CopyTo(New Cell(Me, entry.Item1.RowObject, entry.Item1.ColumnObject), DataTransferMode.Copy), entry.Item2, entry.Item3))
        Next
        For Each entry In snapshots
            If entry.Item2 < 0 OrElse entry.Item3 < 0 OrElse entry.Item2 >= _columns.Count OrElse entry.Item3 >= _rows.Count Then Continue For
            Dim target As Cell = Me(entry.Item2, entry.Item3)
            entry.Item1.CopyTo(target, mode)
            RefreshCell(target)
        Next
    End Sub

    Public Sub Merge(ByVal range As Range)
        _merges.Add(range)
        RefreshAll()
    End Sub

    Public Sub UnMerge(ByVal range As Range)
        _merges.RemoveAll(Function(m) m.LeftColumn >= range.LeftColumn AndAlso m.RightColumn <= range.RightColumn AndAlso m.TopRow >= range.TopRow AndAlso m.BottomRow <= range.BottomRow)
        RefreshAll()
    End Sub

    ''' <summary>True for a cell covered by a merge that does not start at it (shown blank).</summary>
    Private Function IsMergedAway(ByVal column As Integer, ByVal row As Integer) As Boolean
        For Each m As Range In _merges
            If m.Contains(column, row) AndAlso Not (m.LeftColumn = column AndAlso m.TopRow = row) Then Return True
        Next
        Return False
    End Function

    ''' <summary>The layout (columns, headers, editors, rows) from the form's resources.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Data As SheetData
        Get
            Return _data
        End Get
        Set(ByVal value As SheetData)
            _data = value
            If value Is Nothing Then Return
            _suspend += 1
            Try
                _merges.Clear()
                _rows.List.Clear()
                MaxColumns = 0
                _loading = True
                value.ApplyTo(Me)
            Finally
                _loading = False
                _suspend -= 1
                _dirty = True
                RefreshAll()
            End Try
        End Set
    End Property

    Friend Sub AddMerge(ByVal range As Range)
        _merges.Add(range)
    End Sub

#End Region

#Region "Values"

    Friend Sub StoreText(ByVal cell As Cell, ByVal text As String)
        Dim value As Object = Nothing
        If Not cell.EffectiveEditor.ParseText(text, value) Then value = If(String.IsNullOrEmpty(text), Nothing, text)
        StoreValue(cell, value)
    End Sub

    ''' <summary>Stores a value; a user's entry or a change raises ValueChanging (which may cancel or replace it), a change ValueChanged.</summary>
    Friend Function StoreValue(ByVal cell As Cell, ByVal value As Object) As Boolean
        Dim position As Position = cell.Position
        Dim oldValue As Object = cell.StoredValue
        Dim notify As Boolean = Not _loading
        If notify AndAlso (_userAction OrElse Not Object.Equals(oldValue, cell.EffectiveEditor.Normalize(value))) Then
            Dim changing As New ValueChangingEventArgs(position, oldValue, value)
            RaiseEvent ValueChanging(Me, changing)
            If changing.Cancel Then Return False
            value = changing.Value
        End If
        cell.StoredValue = cell.EffectiveEditor.Normalize(value)
        If IsEditing(cell) Then
            EditingText = cell.EffectiveEditor.FormatValue(cell.StoredValue)
        Else
            RefreshCell(cell)
        End If
        If notify AndAlso Not Object.Equals(oldValue, cell.StoredValue) Then
            RaiseEvent ValueChanged(Me, New ValueChangedEventArgs(position))
            If _userAction Then RaiseEvent CellNotify(Me, New CellNotifyEventArgs(CellNotifyEvents.ValueChanged, position, EventArgs.Empty))
        End If
        Return True
    End Function

    Public Function GetCellInfo(ByVal column As Integer, ByVal row As Integer, ByVal info As CellInfo) As Object
        Dim cell As Cell = Me(column, row)
        Select Case info
            Case CellInfo.Editor
                Return cell.Editor
            Case CellInfo.Enabled
                Return cell.Enabled
            Case CellInfo.Tag
                Return cell.Tag
            Case CellInfo.Text
                Return cell.Text
            Case Else
                Return cell.Value
        End Select
    End Function

    Public Function GetCellInfo(ByVal position As Position, ByVal info As CellInfo) As Object
        Return GetCellInfo(position.Column, position.Row, info)
    End Function

    Public Sub SetCellInfo(ByVal position As Position, ByVal info As CellInfo, ByVal value As Object)
        Dim cell As Cell = Me(position.Column, position.Row)
        Select Case info
            Case CellInfo.Editor
                cell.Editor = DirectCast(value, GridEditor)
            Case CellInfo.Enabled
                cell.Enabled = CBool(value)
            Case CellInfo.Tag
                cell.Tag = value
            Case CellInfo.Text
                cell.Text = CStr(value)
            Case Else
                cell.Value = value
        End Select
    End Sub

    ''' <summary>The first cell (row by row) whose text equals the text; empty when none.</summary>
    Public Function FindText(ByVal text As String) As Position
        For r As Integer = 0 To _rows.Count - 1
            For c As Integer = 0 To _columns.Count - 1
                If String.Equals(Me(c, r).Text, text, StringComparison.Ordinal) Then Return New Position(c, r)
            Next
        Next
        Return Position.Empty
    End Function

    ''' <summary>The cell CellValue, CellEditor and CellEnabled refer to.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CellPosition As Position
        Get
            Return _cellPosition
        End Get
        Set(ByVal value As Position)
            _cellPosition = value
        End Set
    End Property

    ''' <summary>Stored value of the cell at CellPosition (while it is edited, the value before the edit).</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CellValue As Object
        Get
            Return Me(_cellPosition.Column, _cellPosition.Row).StoredValue
        End Get
        Set(ByVal value As Object)
            Me(_cellPosition.Column, _cellPosition.Row).Value = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CellEditor As GridEditor
        Get
            Return Me(_cellPosition.Column, _cellPosition.Row).Editor
        End Get
        Set(ByVal value As GridEditor)
            Me(_cellPosition.Column, _cellPosition.Row).Editor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CellEnabled As Boolean
        Get
            Return Me(_cellPosition.Column, _cellPosition.Row).Enabled
        End Get
        Set(ByVal value As Boolean)
            Me(_cellPosition.Column, _cellPosition.Row).Enabled = value
        End Set
    End Property

    ''' <summary>True when the user may change the cell.</summary>
    Friend Function IsEditable(ByVal cell As Cell) As Boolean
        Return cell.Enabled AndAlso cell.RowObject.Enabled AndAlso cell.ColumnObject.Enabled AndAlso Not cell.ColumnObject.Lock AndAlso Not IsMergedAway(cell.ColumnObject.Index, cell.RowObject.Index)
    End Function

#End Region

#Region "Position, selection, editing"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ActivePosition As Position
        Get
            ' The cell the grid shows as current (its first cell once rows are shown) is the active one until another is made so.
            If _active.IsEmpty AndAlso _grid.CurrentCell IsNot Nothing Then _active = New Position(_grid.CurrentCell.ColumnIndex, _grid.CurrentCell.RowIndex)
            If _active.IsEmpty OrElse _active.Row >= _rows.Count OrElse _active.Column >= _columns.Count Then Return Position.Empty
            Return _active
        End Get
        Set(ByVal value As Position)
            _active = value
            If CanShow() Then ShowActive()
        End Set
    End Property

    Public ReadOnly Property ActiveCell As Cell
        Get
            Dim p As Position = ActivePosition
            If p.IsEmpty Then Return Nothing
            Return Me(p.Column, p.Row)
        End Get
    End Property

    Private Sub ShowActive()
        If _active.IsEmpty OrElse _active.Row >= _grid.RowCount OrElse _active.Column >= _grid.ColumnCount Then Return
        Dim wasSyncing As Boolean = _syncing
        _syncing = True
        Try
            _grid.CurrentCell = _grid(_active.Column, _active.Row)
        Catch ex As InvalidOperationException
        Finally
            _syncing = wasSyncing
        End Try
    End Sub

    ''' <summary>Scrolls so that the position is the top-left cell shown.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TopLeft As Position
        Get
            Return New Position(Math.Max(0, _grid.FirstDisplayedScrollingColumnIndex), Math.Max(0, _grid.FirstDisplayedScrollingRowIndex))
        End Get
        Set(ByVal value As Position)
            If value.IsEmpty Then Return
            Try
                If value.Row < _grid.RowCount AndAlso _grid.Rows(value.Row).Visible Then _grid.FirstDisplayedScrollingRowIndex = value.Row
                If value.Column < _grid.ColumnCount AndAlso _grid.Columns(value.Column).Visible Then _grid.FirstDisplayedScrollingColumnIndex = value.Column
            Catch ex As InvalidOperationException
            End Try
        End Set
    End Property

    ''' <summary>Selects a block and makes its top-left cell active.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CellRange As Range
        Get
            Dim blocks As Range() = GetBlocks(BlocksType.Select)
            Return If(blocks.Length = 0, New Range(), blocks(0))
        End Get
        Set(ByVal value As Range)
            SelectBlock(value)
        End Set
    End Property

    Friend Sub SelectBlock(ByVal range As Range)
        If range Is Nothing OrElse range.IsEmpty OrElse _rows.Count = 0 OrElse _columns.Count = 0 Then Return
        RefreshIfDirty()
        Dim right As Integer = Math.Min(range.RightColumn, _columns.Count - 1)
        Dim bottom As Integer = Math.Min(range.BottomRow, _rows.Count - 1)
        _active = New Position(range.LeftColumn, range.TopRow)
        ShowActive()
        _syncing = True
        Try
            _grid.ClearSelection()
            For r As Integer = range.TopRow To bottom
                If Not _grid.Rows(r).Visible Then Continue For
                For c As Integer = range.LeftColumn To right
                    If _grid.Columns(c).Visible Then _grid(c, r).Selected = True
                Next
            Next
        Finally
            _syncing = False
        End Try
        If range.RowCount > 1 OrElse right > range.LeftColumn Then RaiseEvent BlockSelected(Me, New BlockSelectedEventArgs())
    End Sub

    ''' <summary>The selected blocks: runs of rows selected over the same columns. With nothing selected, the active cell.</summary>
    Public Function GetBlocks(ByVal type As BlocksType) As Range()
        Dim spans As New SortedDictionary(Of Integer, Tuple(Of Integer, Integer))
        For Each gridCell As DataGridViewCell In _grid.SelectedCells
            Dim span As Tuple(Of Integer, Integer) = Nothing
            If spans.TryGetValue(gridCell.RowIndex, span) Then
                spans(gridCell.RowIndex) = Tuple.Create(Math.Min(span.Item1, gridCell.ColumnIndex), Math.Max(span.Item2, gridCell.ColumnIndex))
            Else
                spans(gridCell.RowIndex) = Tuple.Create(gridCell.ColumnIndex, gridCell.ColumnIndex)
            End If
        Next
        Dim result As New List(Of Range)
        Dim top As Integer = -1, last As Integer = -1
        Dim current As Tuple(Of Integer, Integer) = Nothing
        For Each pair In spans
            If current IsNot Nothing AndAlso pair.Key = last + 1 AndAlso pair.Value.Equals(current) Then
                last = pair.Key
                Continue For
            End If
            If current IsNot Nothing Then result.Add(New Range(current.Item1, top, current.Item2, last))
            current = pair.Value
            top = pair.Key
            last = pair.Key
        Next
        If current IsNot Nothing Then result.Add(New Range(current.Item1, top, current.Item2, last))
        If result.Count = 0 AndAlso Not ActivePosition.IsEmpty Then result.Add(New Range(_active.Column, _active.Row, _active.Column, _active.Row))
        Return result.ToArray()
    End Function

    ''' <summary>Whole-row ranges covering the rows of the blocks, one per run of adjacent rows.</summary>
    Protected Friend Function RowRanges(ByVal blocks As Range()) As Range()
        Dim rows As New SortedSet(Of Integer)
        For Each block As Range In blocks
            If block.IsEmpty Then Continue For
            For r As Integer = block.TopRow To Math.Min(block.BottomRow, _rows.Count - 1)
                rows.Add(r)
            Next
        Next
        Dim result As New List(Of Range)
        Dim top As Integer = -1, last As Integer = -1
        For Each r As Integer In rows
            If top >= 0 AndAlso r = last + 1 Then
                last = r
                Continue For
            End If
            If top >= 0 Then result.Add(New Range(0, top, Math.Max(0, _columns.Count - 1), last, RangeStyle.Row))
            top = r
            last = r
        Next
        If top >= 0 Then result.Add(New Range(0, top, Math.Max(0, _columns.Count - 1), last, RangeStyle.Row))
        Return result.ToArray()
    End Function

    Public Function GetSelection() As Range()
        Return GetBlocks(BlocksType.Selection)
    End Function

    ''' <summary>Area under a client point; range is set to the cell there.</summary>
    Public Function HitTest(ByVal point As Point, ByRef range As Range) As SheetArea
        Dim info As DataGridView.HitTestInfo = _grid.HitTest(point.X, point.Y)
        range = New Range()
        Select Case info.Type
            Case DataGridViewHitTestType.Cell
                range = New Range(info.ColumnIndex, info.RowIndex, info.ColumnIndex, info.RowIndex)
                Return SheetArea.Cells
            Case DataGridViewHitTestType.ColumnHeader
                Return SheetArea.ColumnHeaders
            Case DataGridViewHitTestType.RowHeader
                Return SheetArea.RowHeaders
            Case DataGridViewHitTestType.TopLeftHeader
                Return SheetArea.CornerHeaders
        End Select
        Return SheetArea.None
    End Function

    ''' <summary>True while a cell editor is open; False commits the edit (stays True if the commit is refused).</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property EditState As Boolean
        Get
            Return _comboOpen OrElse _grid.IsCurrentCellInEditMode
        End Get
        Set(ByVal value As Boolean)
            If value Then
                If Not EditState Then _grid.BeginEdit(True)
            ElseIf _comboOpen Then
                CloseCombo(True)
            ElseIf _grid.IsCurrentCellInEditMode Then
                _grid.EndEdit()
            End If
        End Set
    End Property

    Friend Function IsEditing(ByVal cell As Cell) As Boolean
        Return _editingCell Is cell AndAlso EditState
    End Function

    Friend ReadOnly Property EditingControl As Control
        Get
            If _comboOpen Then Return _combo
            Return _grid.EditingControl
        End Get
    End Property

    Friend Property EditingText As String
        Get
            If _comboOpen Then Return _combo.Text
            If _grid.EditingControl IsNot Nothing Then Return _grid.EditingControl.Text
            Return Convert.ToString(_grid.CurrentCell.EditedFormattedValue)
        End Get
        Set(ByVal value As String)
            If _comboOpen Then
                _combo.SelectedIndex = _combo.FindStringExact(value)
            ElseIf _grid.EditingControl IsNot Nothing Then
                _grid.EditingControl.Text = value
            End If
        End Set
    End Property

    Private Sub EndEditQuietly()
        If _comboOpen Then CloseCombo(False)
        If _grid.IsCurrentCellInEditMode Then
            _grid.CancelEdit()
            _grid.EndEdit()
        End If
    End Sub

    ''' <summary>Opens the drop-down of a combo cell over the cell, with the editor's items.</summary>
    Private Sub OpenCombo(ByVal cell As Cell)
        Dim editor As SuperiorComboEditor = DirectCast(cell.EffectiveEditor, SuperiorComboEditor)
        _combo.Items.Clear()
        For Each item As ComboItem In editor.Items
            _combo.Items.Add(item.ToString())
        Next
        _combo.SelectedIndex = editor.IndexOfValue(cell.StoredValue)
        _combo.Bounds = _grid.GetCellDisplayRectangle(cell.ColumnObject.Index, cell.RowObject.Index, False)
        _editingCell = cell
        _comboOpen = True
        _combo.Visible = True
        _combo.Focus()
        RaiseEvent EnterEdit(Me, New EnterEditEventArgs())
    End Sub

    ''' <summary>Leaves the combo edit: LeaveEdit may keep it open; on commit the chosen item's value is stored as the user's.</summary>
    Private Sub CloseCombo(ByVal commit As Boolean)
        If Not _comboOpen Then Return
        Dim cell As Cell = _editingCell
        If commit Then
            Dim leave As New LeaveEditEventArgs()
            RaiseEvent LeaveEdit(Me, leave)
            If leave.Cancel Then Return
        End If
        Dim text As String = _combo.Text
        _comboOpen = False
        _editingCell = Nothing
        _combo.Visible = False
        If commit Then
            Dim value As Object = Nothing
            If cell.EffectiveEditor.ParseText(text, value) Then
                _userAction = True
                Try
                    StoreValue(cell, value)
                Finally
                    _userAction = False
                End Try
            End If
        End If
        RefreshCell(cell)
        If Me.ContainsFocus AndAlso Not _grid.Focused Then _grid.Focus()
    End Sub

    Private Sub Combo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles _combo.SelectionChangeCommitted
        If _comboOpen AndAlso Not _combo.DroppedDown Then CloseCombo(True)
    End Sub

    Private Sub Combo_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles _combo.DropDownClosed
        If _comboOpen Then CloseCombo(True)
    End Sub

    Private Sub Combo_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _combo.Leave
        If _comboOpen Then CloseCombo(True)
    End Sub

#End Region

#Region "Looks and flags"

    ''' <summary>False stops showing changes until it is True again.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Redraw As Boolean
        Get
            Return _redraw
        End Get
        Set(ByVal value As Boolean)
            If _redraw = value Then Return
            _redraw = value
            If value Then RefreshIfDirty()
        End Set
    End Property

    ''' <summary>Formula recalculation flag; the sheets hold no formulas.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property AutoCalculate As Boolean = True

    ''' <summary>Ctrl+X/C/V on the sheet.</summary>
    Public Property AllowClipboard As Boolean = True

    ''' <summary>Kept for the designers; the combo cells always drop down.</summary>
    Public Property AllowDropDown As Boolean

    ''' <summary>Dragging the selected rows out of the sheet as a DragDropRangeItem.</summary>
    Public Property AllowDragDropRange As Boolean

    ''' <summary>Select the whole text when an edit starts.</summary>
    Public Property HighlightEditText As Boolean = True

    ''' <summary>Cursor over the cells (Nothing = the default).</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CrossCursor As Cursor
        Get
            Return _grid.Cursor
        End Get
        Set(ByVal value As Cursor)
            _grid.Cursor = If(value, Cursors.Default)
        End Set
    End Property

    ''' <summary>Suspends showing changes; pairs with EndUpdate.</summary>
    Public Sub BeginUpdate()
        _suspend += 1
    End Sub

    Public Sub EndUpdate()
        If _suspend > 0 Then _suspend -= 1
        RefreshIfDirty()
    End Sub

    Public Sub AutofitColumnWidth()
        For Each column As Column In _columns.List
            AutofitColumnWidth(column.Index)
        Next
    End Sub

    Public Sub AutofitColumnWidth(ByVal column As Integer)
        RefreshIfDirty()
        If column < 0 OrElse column >= _grid.ColumnCount Then Return
        _grid.AutoResizeColumn(column, DataGridViewAutoSizeColumnMode.AllCells)
        _columns(column).SetWidthFromGrid(_grid.Columns(column).Width)
    End Sub

    Public Sub AutofitRowHeight()
        For Each row As Row In _rows.List
            AutofitRowHeight(row.Index)
        Next
    End Sub

    Public Sub AutofitRowHeight(ByVal row As Integer)
        RefreshIfDirty()
        If row < 0 OrElse row >= _grid.RowCount Then Return
        _grid.AutoResizeRow(row, DataGridViewAutoSizeRowMode.AllCells)
        _rows(row).SetHeightFromGrid(_grid.Rows(row).Height)
    End Sub

#End Region

#Region "Showing the model in the grid"

    Private Function CanShow() As Boolean
        Return _suspend = 0 AndAlso _redraw AndAlso Not _dirty
    End Function

    Private Sub RefreshIfDirty()
        If _suspend = 0 AndAlso _redraw AndAlso _dirty Then RebuildGrid()
    End Sub

    Friend Sub RefreshAll()
        _dirty = True
        RefreshIfDirty()
    End Sub

    Friend Sub RefreshCell(ByVal cell As Cell)
        If Not CanShow() Then
            ' Shown again as a whole once redraw or updating is back on.
            _dirty = True
            Return
        End If
        Dim wasSyncing As Boolean = _syncing
        _syncing = True
        Try
            SyncCell(cell)
        Finally
            _syncing = wasSyncing
        End Try
    End Sub

    Friend Sub RefreshRow(ByVal row As Row)
        If Not CanShow() Then
            ' Shown again as a whole once redraw or updating is back on.
            _dirty = True
            Return
        End If
        Dim wasSyncing As Boolean = _syncing
        _syncing = True
        Try
            SyncRow(row)
        Finally
            _syncing = wasSyncing
        End Try
    End Sub

    Friend Sub RefreshColumn(ByVal column As Column)
        If Not CanShow() Then
            ' Shown again as a whole once redraw or updating is back on.
            _dirty = True
            Return
        End If
        Dim wasSyncing As Boolean = _syncing
        _syncing = True
        Try
            SyncColumn(column)
            For Each row As Row In _rows.List
                SyncCell(row.Cells(column.Index))
            Next
        Finally
            _syncing = wasSyncing
        End Try
    End Sub

    Friend Sub RefreshHeaders()
        If Not CanShow() Then
            ' Shown again as a whole once redraw or updating is back on.
            _dirty = True
            Return
        End If
        Dim wasSyncing As Boolean = _syncing
        _syncing = True
        Try
            SyncHeaders()
        Finally
            _syncing = wasSyncing
        End Try
    End Sub

    ''' <summary>Builds the grid's rows and columns anew from the sheet.</summary>
    Private Sub RebuildGrid()
        _dirty = False
        Dim wasSyncing As Boolean = _syncing
        _syncing = True
        Try
            EndEditQuietly()
            _grid.Rows.Clear()
            While _grid.ColumnCount > _columns.Count
                _grid.Columns.RemoveAt(_grid.ColumnCount - 1)
            End While
            While _grid.ColumnCount < _columns.Count
                Dim gridColumn As New DataGridViewTextBoxColumn()
                gridColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                _grid.Columns.Add(gridColumn)
            End While
            For Each column As Column In _columns.List
                SyncColumn(column)
            Next
            If _rows.Count > 0 AndAlso _columns.Count > 0 Then _grid.Rows.Add(_rows.Count)
            For Each row As Row In _rows.List
                SyncRow(row)
            Next
            SyncHeaders()
            ShowActive()
        Finally
            _syncing = wasSyncing
        End Try
    End Sub

    Private Sub SyncColumn(ByVal column As Column)
        If column.Index >= _grid.ColumnCount Then Return
        Dim gridColumn As DataGridViewColumn = _grid.Columns(column.Index)
        gridColumn.Width = column.Width
        Try
            gridColumn.Visible = Not column.Hidden
        Catch ex As InvalidOperationException
        End Try
        Select Case column.AlignHorizontal
            Case AlignHorizontal.Center
                gridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Case AlignHorizontal.Right
                gridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Case Else
                gridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        End Select
        gridColumn.HeaderText = Headers.Joined(column.Captions, Environment.NewLine)
    End Sub

    Private Sub SyncRow(ByVal row As Row)
        If row.Index >= _grid.RowCount Then Return
        Dim gridRow As DataGridViewRow = _grid.Rows(row.Index)
        gridRow.Height = row.Height
        gridRow.ErrorText = row.ErrorText
        gridRow.DefaultCellStyle.BackColor = row.BackColor
        gridRow.HeaderCell.Value = Headers.Joined(row.Captions, " ")
        Try
            gridRow.Visible = Not row.Hidden
        Catch ex As InvalidOperationException
        End Try
        For Each cell As Cell In row.Cells
            SyncCell(cell)
        Next
    End Sub

    Private Sub SyncHeaders()
        _grid.RowHeadersVisible = _rowHeaders.Visible
        _grid.ColumnHeadersVisible = _columnHeaders.Visible
        _grid.TopLeftHeaderCell.Value = _cornerHeaders.CornerText()
        For Each column As Column In _columns.List
            If column.Index < _grid.ColumnCount Then _grid.Columns(column.Index).HeaderText = Headers.Joined(column.Captions, Environment.NewLine)
        Next
        For Each row As Row In _rows.List
            If row.Index < _grid.RowCount Then _grid.Rows(row.Index).HeaderCell.Value = Headers.Joined(row.Captions, " ")
        Next
    End Sub

    ''' <summary>Shows one cell's text; read-only, and grey when it is disabled (combo cells open the sheet's drop-down).</summary>
    Private Sub SyncCell(ByVal cell As Cell)
        Dim c As Integer = cell.ColumnObject.Index
        Dim r As Integer = cell.RowObject.Index
        If r >= _grid.RowCount OrElse c >= _grid.ColumnCount Then Return
        If _grid.IsCurrentCellInEditMode AndAlso _grid.CurrentCell.RowIndex = r AndAlso _grid.CurrentCell.ColumnIndex = c Then Return
        Dim editor As GridEditor = cell.EffectiveEditor
        Dim editable As Boolean = IsEditable(cell)
        Dim text As String = If(IsMergedAway(c, r), String.Empty, editor.FormatValue(cell.StoredValue))
        Dim gridCell As DataGridViewCell = _grid.Rows(r).Cells(c)
        gridCell.Value = text
        gridCell.ReadOnly = Not editable
        Dim shownEnabled As Boolean = cell.Enabled AndAlso cell.RowObject.Enabled AndAlso cell.ColumnObject.Enabled
        gridCell.Style.BackColor = If(shownEnabled, Color.Empty, SystemColors.Control)
        gridCell.Style.ForeColor = If(shownEnabled, Color.Empty, SystemColors.GrayText)
    End Sub

#End Region

#Region "Grid events"

    Private Function ModelCell(ByVal column As Integer, ByVal row As Integer) As Cell
        If row < 0 OrElse column < 0 OrElse row >= _rows.Count OrElse column >= _columns.Count Then Return Nothing
        Return Me(column, row)
    End Function

    Private Sub Grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles _grid.CellBeginEdit
        Dim cell As Cell = ModelCell(e.ColumnIndex, e.RowIndex)
        If cell Is Nothing OrElse Not IsEditable(cell) Then
            e.Cancel = True
            Return
        End If
        If TypeOf cell.EffectiveEditor Is SuperiorComboEditor Then
            e.Cancel = True
            OpenCombo(cell)
            Return
        End If
        _editingCell = cell
        RaiseEvent EnterEdit(Me, New EnterEditEventArgs())
    End Sub

    Private Sub Grid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles _grid.EditingControlShowing
        If _editingCell Is Nothing Then Return
        Dim box As TextBox = TryCast(e.Control, TextBox)
        Dim textEditor As TextEditor = TryCast(_editingCell.EffectiveEditor, TextEditor)
        If box IsNot Nothing Then
            box.MaxLength = If(textEditor IsNot Nothing AndAlso textEditor.MaxLength > 0 AndAlso Not textEditor.LengthAsByte, textEditor.MaxLength, 32767)
            If Not HighlightEditText Then box.SelectionStart = box.TextLength
        End If
    End Sub

    ''' <summary>Leaving an edit: LeaveEdit may keep it open; invalid text raises CellNotify(EditValueInvalid); a valid value is stored as the user's.</summary>
    Private Sub Grid_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles _grid.CellValidating
        If _syncing OrElse Not _grid.IsCurrentCellInEditMode OrElse _editingCell Is Nothing Then Return
        Dim cell As Cell = _editingCell
        Dim leave As New LeaveEditEventArgs()
        RaiseEvent LeaveEdit(Me, leave)
        If leave.Cancel Then
            e.Cancel = True
            Return
        End If
        Dim text As String = EditingText
        Dim value As Object = Nothing
        If Not cell.EffectiveEditor.ParseText(text, value) Then
            Dim invalid As New InvalidEventArgs()
            RaiseEvent CellNotify(Me, New CellNotifyEventArgs(CellNotifyEvents.EditValueInvalid, cell.Position, invalid))
            If invalid.Cancel Then e.Cancel = True
            Return
        End If
        _userAction = True
        Try
            StoreValue(cell, value)
        Finally
            _userAction = False
        End Try
    End Sub

    Private Sub Grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _grid.CellEndEdit
        Dim cell As Cell = _editingCell
        _editingCell = Nothing
        If cell IsNot Nothing Then
            Dim wasSyncing As Boolean = _syncing
            _syncing = True
            Try
                ' Shows the stored value: the new one, or the old one after a refused or cancelled edit.
                If cell.RowObject.Index < _grid.RowCount Then SyncCell(cell)
            Finally
                _syncing = wasSyncing
            End Try
        End If
    End Sub

    Private Sub Grid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles _grid.DataError
        e.ThrowException = False
    End Sub

    Private Sub Grid_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _grid.CurrentCellChanged
        If _syncing OrElse _grid.CurrentCell Is Nothing Then Return
        _active = New Position(_grid.CurrentCell.ColumnIndex, _grid.CurrentCell.RowIndex)
        RaiseEvent EnteredCell(Me, EventArgs.Empty)
    End Sub

    Private Sub Grid_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _grid.SelectionChanged
        If _syncing Then Return
        If _grid.SelectedCells.Count > 1 Then RaiseEvent BlockSelected(Me, New BlockSelectedEventArgs())
    End Sub

    ''' <summary>Mono raises the grid's CellClick on mouse down, before the click selects the cell: the sheet's click follows once it has.</summary>
    Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _grid.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        _grid.BeginInvoke(New Action(
            Sub()
                RaiseEvent CellClick(Me, New ClickEventArgs(e.ColumnIndex, e.RowIndex))
                RaiseEvent CellNotify(Me, New CellNotifyEventArgs(CellNotifyEvents.Click, New Position(e.ColumnIndex, e.RowIndex), EventArgs.Empty))
            End Sub))
    End Sub

    Private Sub Grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles _grid.CellDoubleClick
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        RaiseEvent CellDoubleClick(Me, New ClickEventArgs(e.ColumnIndex, e.RowIndex))
    End Sub

    Private Sub Grid_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles _grid.CellMouseClick
        If e.RowIndex < 0 AndAlso e.ColumnIndex < 0 Then
            _cornerHeaders.RaiseHeaderClick(New ClickEventArgs(0, 0))
        ElseIf e.RowIndex < 0 Then
            _columnHeaders.RaiseHeaderClick(New ClickEventArgs(e.ColumnIndex, -1))
        ElseIf e.ColumnIndex < 0 Then
            _rowHeaders.RaiseHeaderClick(New ClickEventArgs(-1, e.RowIndex))
        End If
    End Sub

    Private Sub Grid_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles _grid.ColumnWidthChanged
        If _syncing OrElse e.Column.Index >= _columns.Count Then Return
        _columns(e.Column.Index).SetWidthFromGrid(e.Column.Width)
        RaiseEvent ColumnWidthChanged(Me, New ResizedEventArgs(New SpanSize(e.Column.Index, 1, e.Column.Width)))
    End Sub

    Private Sub Grid_RowHeightChanged(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles _grid.RowHeightChanged
        If _syncing OrElse e.Row.Index < 0 OrElse e.Row.Index >= _rows.Count Then Return
        _rows(e.Row.Index).SetHeightFromGrid(e.Row.Height)
        RaiseEvent RowHeightChanged(Me, New ResizedEventArgs(New SpanSize(e.Row.Index, 1, e.Row.Height)))
    End Sub

    Private Sub Grid_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles _grid.Scroll
        If _comboOpen Then CloseCombo(True)
        OnScroll(Me, e)
    End Sub

    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _grid.KeyDown
        OnKeyDown(e)
    End Sub

    Private Sub Grid_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _grid.KeyUp
        OnKeyUp(e)
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _grid.MouseDown
        _dragStart = If(e.Button = MouseButtons.Left, e.Location, Point.Empty)
        OnMouseDown(e)
    End Sub

    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _grid.MouseUp
        _dragStart = Point.Empty
        OnMouseUp(e)
    End Sub

    Private Sub Grid_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _grid.MouseMove
        OnMouseMove(e)
        If AllowDragDropRange AndAlso e.Button = MouseButtons.Left AndAlso Not _dragStart.IsEmpty AndAlso Not EditState Then
            Dim drag As Size = SystemInformation.DragSize
            If Math.Abs(e.X - _dragStart.X) > drag.Width OrElse Math.Abs(e.Y - _dragStart.Y) > drag.Height Then
                _dragStart = Point.Empty
                _grid.DoDragDrop(New DragDropRangeItem(RowRanges(GetBlocks(BlocksType.Selection))), DragDropEffects.Copy)
            End If
        End If
    End Sub

    Private Sub Grid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _grid.Click
        OnClick(e)
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _grid.DoubleClick
        OnDoubleClick(e)
    End Sub

    ''' <summary>Runs the sheet's own keys: shortcuts, then Ctrl+X/C/V. True when the key was used up.</summary>
    Friend Function ProcessSheetKey(ByVal keyData As Keys) As Boolean
        For Each shortCut As ShortCut In _shortCuts
            If shortCut.Key = keyData Then
                shortCut.RaiseNotify(Me, New ShortCutNotifyEventArgs(ActivePosition, shortCut.Actions))
                ' Then the key does what it does (Escape cancels the edit).
                Exit For
            End If
        Next
        If _comboOpen Then
            Select Case keyData
                Case Keys.Escape
                    CloseCombo(False)
                    Return True
                Case Keys.Enter, Keys.Tab
                    CloseCombo(True)
                    Return True
            End Select
            Return False
        End If
        If Not AllowClipboard OrElse EditState OrElse ActivePosition.IsEmpty Then Return False
        ' KeyDown comes first: a handler that handles the key keeps the sheet from copying or pasting.
        If keyData = (Keys.Control Or Keys.C) OrElse keyData = (Keys.Control Or Keys.V) OrElse keyData = (Keys.Control Or Keys.X) Then
            Dim key As New KeyEventArgs(keyData)
            OnKeyDown(key)
            If key.Handled Then Return True
        End If
        Select Case keyData
            Case Keys.Control Or Keys.C
                Return Clip(ClippingAction.Copy)
            Case Keys.Control Or Keys.V
                Return Clip(ClippingAction.Paste)
            Case Keys.Control Or Keys.X
                Return Clip(ClippingAction.Cut)
        End Select
        Return False
    End Function

    ''' <summary>Raises ClippingData, then does the built-in copy, cut or paste unless cancelled. Changes count as the user's.</summary>
    Friend Function Clip(ByVal action As ClippingAction) As Boolean
        Dim e As New ClippingDataEventArgs(action)
        _userAction = True
        Try
            RaiseEvent ClippingData(Me, e)
            If e.Cancel Then Return True
            Dim cell As Cell = ActiveCell
            Select Case action
                Case ClippingAction.Copy, ClippingAction.Cut
                    If cell.Text <> String.Empty Then Clipboard.SetText(cell.Text)
                    If action = ClippingAction.Cut AndAlso IsEditable(cell) Then StoreValue(cell, Nothing)
                Case ClippingAction.Paste
                    Dim text As String = If(e.Data Is Nothing, Clipboard.GetText(), e.Data.ToString())
                    If IsEditable(cell) Then StoreText(cell, text)
            End Select
        Finally
            _userAction = False
        End Try
        Return True
    End Function

#End Region

#Region "Events"

    Public Event ValueChanged As ValueChangedEventHandler
    Public Event ValueChanging As ValueChangingEventHandler
    Public Event CellNotify As CellNotifyEventHandler
    Public Event CellClick As ClickEventHandler
    Public Event CellDoubleClick As ClickEventHandler
    Public Event EnterEdit As EnterEditEventHandler
    Public Event LeaveEdit As LeaveEditEventHandler
    Public Event EnteredCell As EventHandler
    Public Event BlockSelected As BlockSelectedEventHandler
    Public Event ColumnWidthChanged As ResizedEventHandler
    Public Event RowHeightChanged As ResizedEventHandler
    Public Event Scroll As EventHandler
    Public Event ClippingData As ClippingDataEventHandler
    ''' <summary>Drag-fill; this grid has no fill handle, so it is never raised.</summary>
    Public Event FillingData As FillingDataEventHandler

    Protected Overridable Sub OnScroll(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Scroll(sender, e)
    End Sub

#End Region

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        _suspend += 1
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        If _suspend > 0 Then _suspend -= 1
        RefreshIfDirty()
    End Sub

End Class
