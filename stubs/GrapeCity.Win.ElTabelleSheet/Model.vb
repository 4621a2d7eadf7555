' Stand-in for the cell, row, column and header objects of the outside ElTabelle grid
' (GrapeCity.Win.ElTabelleSheet). They hold the sheet's data; the Sheet shows them in its grid.
Imports GrapeCity.Win.ElTabelleSheet.Editors

''' <summary>One cell: its value, own editor (else the column's), Enabled and Tag.</summary>
Public Class Cell
    Friend ReadOnly Sheet As Sheet
    Friend ReadOnly RowObject As Row
    Friend ReadOnly ColumnObject As Column
    Friend StoredValue As Object
    Friend OwnEditor As GridEditor
    Private _enabled As Boolean = True

    Friend Sub New(ByVal sheet As Sheet, ByVal row As Row, ByVal column As Column)
        Me.Sheet = sheet
        Me.RowObject = row
        Me.ColumnObject = column
    End Sub

    Friend ReadOnly Property Position As Position
        Get
            Return New Position(ColumnObject.Index, RowObject.Index)
        End Get
    End Property

    ''' <summary>The editor in force: the cell's own, else the column's, else a text editor.</summary>
    Friend ReadOnly Property EffectiveEditor As GridEditor
        Get
            If OwnEditor IsNot Nothing Then Return OwnEditor
            If ColumnObject.Editor IsNot Nothing Then Return ColumnObject.Editor
            Return Sheet.DefaultEditor
        End Get
    End Property

    Public Property Value As Object
        Get
            Return StoredValue
        End Get
        Set(ByVal value As Object)
            Sheet.StoreValue(Me, value)
        End Set
    End Property

    ''' <summary>Display text; while the cell is being edited, the text in its editor.</summary>
    Public Property Text As String
        Get
            If Sheet.IsEditing(Me) Then Return Sheet.EditingText
            Return EffectiveEditor.FormatValue(StoredValue)
        End Get
        Set(ByVal value As String)
            If Sheet.IsEditing(Me) Then
                Sheet.EditingText = value
            Else
                Sheet.StoreText(Me, value)
            End If
        End Set
    End Property

    ''' <summary>The cell's own editor; a cell without one hands out a copy of its column's editor.</summary>
    Public Property Editor As GridEditor
        Get
            Dim result As GridEditor = OwnEditor
            If result Is Nothing Then result = DirectCast(EffectiveEditor.Clone(), GridEditor)
            result.ActiveSheet = Sheet
            Return result
        End Get
        Set(ByVal value As GridEditor)
            OwnEditor = value
            If value IsNot Nothing Then StoredValue = value.Normalize(StoredValue)
            Sheet.RefreshCell(Me)
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
            Sheet.RefreshCell(Me)
        End Set
    End Property

    Public Property Tag As Object

    Friend Function CopyTo(ByVal target As Cell, ByVal mode As DataTransferMode) As Cell
        If (mode And DataTransferMode.Format) <> 0 Then
            target.OwnEditor = If(OwnEditor Is Nothing, Nothing, DirectCast(OwnEditor.Clone(), GridEditor))
            target._enabled = _enabled
        End If
        If (mode And DataTransferMode.Value) <> 0 Then target.StoredValue = StoredValue
        Return target
    End Function
End Class

''' <summary>One row: its cells, Tag, row-header captions and looks. Everything moves with the row on sort and insert.</summary>
Public Class Row
    Friend ReadOnly Sheet As Sheet
    Friend ReadOnly Cells As New List(Of Cell)
    Friend ReadOnly Captions As New Dictionary(Of Integer, String)
    Friend IndexValue As Integer
    Private _hidden As Boolean
    Private _enabled As Boolean = True
    Private _errorText As String = String.Empty
    Private _backColor As Color = Color.Empty
    Private _height As Integer = 22

    Friend Sub New(ByVal sheet As Sheet)
        Me.Sheet = sheet
    End Sub

    Public ReadOnly Property Index As Integer
        Get
            Return IndexValue
        End Get
    End Property

    Public Property Tag As Object

    Public Property Hidden As Boolean
        Get
            Return _hidden
        End Get
        Set(ByVal value As Boolean)
            _hidden = value
            Sheet.RefreshRow(Me)
        End Set
    End Property

    ''' <summary>False disables every cell of the row.</summary>
    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
            Sheet.RefreshRow(Me)
        End Set
    End Property

    ''' <summary>Error mark shown on the row; empty clears it.</summary>
    Public Property ErrorText As String
        Get
            Return _errorText
        End Get
        Set(ByVal value As String)
            _errorText = If(value, String.Empty)
            Sheet.RefreshRow(Me)
        End Set
    End Property

    Public Property BackColor As Color
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            _backColor = value
            Sheet.RefreshRow(Me)
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = Math.Max(2, value)
            Sheet.RefreshRow(Me)
        End Set
    End Property

    Friend Sub SetHeightFromGrid(ByVal value As Integer)
        _height = value
    End Sub
End Class

Public Class Rows
    Inherits SheetList(Of Row)
End Class

''' <summary>One column: the default editor of its cells, header captions, width and looks.</summary>
Public Class Column
    Friend ReadOnly Sheet As Sheet
    Friend ReadOnly Captions As New Dictionary(Of Integer, String)
    Friend IndexValue As Integer
    Private _editor As GridEditor
    Private _enabled As Boolean = True
    Private _hidden As Boolean
    Private _lock As Boolean
    Private _width As Integer = 80
    Private _align As AlignHorizontal = AlignHorizontal.General

    Friend Sub New(ByVal sheet As Sheet)
        Me.Sheet = sheet
    End Sub

    Public ReadOnly Property Index As Integer
        Get
            Return IndexValue
        End Get
    End Property

    Public Property Tag As Object

    ''' <summary>Default editor of the column's cells (the instance itself).</summary>
    Public Property Editor As GridEditor
        Get
            If _editor IsNot Nothing Then _editor.ActiveSheet = Sheet
            Return _editor
        End Get
        Set(ByVal value As GridEditor)
            _editor = value
            Sheet.RefreshColumn(Me)
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
            Sheet.RefreshColumn(Me)
        End Set
    End Property

    Public Property Hidden As Boolean
        Get
            Return _hidden
        End Get
        Set(ByVal value As Boolean)
            _hidden = value
            Sheet.RefreshColumn(Me)
        End Set
    End Property

    ''' <summary>True makes the column read-only (shown as usual).</summary>
    Public Property Lock As Boolean
        Get
            Return _lock
        End Get
        Set(ByVal value As Boolean)
            _lock = value
            Sheet.RefreshColumn(Me)
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = Math.Max(2, value)
            Sheet.RefreshColumn(Me)
        End Set
    End Property

    Friend Sub SetWidthFromGrid(ByVal value As Integer)
        _width = value
    End Sub

    Public Property AlignHorizontal As AlignHorizontal
        Get
            Return _align
        End Get
        Set(ByVal value As AlignHorizontal)
            _align = value
            Sheet.RefreshColumn(Me)
        End Set
    End Property
End Class

Public Class Columns
    Inherits SheetList(Of Column)
End Class

Friend Enum HeaderKind
    Column
    Row
    Corner
End Enum

''' <summary>One header cell; its caption lives with its row or column.</summary>
Public Class Header
    Private ReadOnly _owner As Headers
    Private ReadOnly _column As Integer
    Private ReadOnly _row As Integer

    Friend Sub New(ByVal owner As Headers, ByVal column As Integer, ByVal row As Integer)
        _owner = owner
        _column = column
        _row = row
    End Sub

    Public Property Caption As String
        Get
            Return _owner.GetCaption(_column, _row)
        End Get
        Set(ByVal value As String)
            _owner.SetCaption(_column, _row, value)
        End Set
    End Property
End Class

''' <summary>Column headers (column, header row), row headers (header column, row) or the corner (column, row).</summary>
Public Class Headers
    Private ReadOnly _sheet As Sheet
    Private ReadOnly _kind As HeaderKind
    Private ReadOnly _corner As New Dictionary(Of Integer, String)
    Friend ReadOnly Merges As New List(Of Range)
    Private _visible As Boolean = True

    Friend Sub New(ByVal sheet As Sheet, ByVal kind As HeaderKind)
        _sheet = sheet
        _kind = kind
    End Sub

    ''' <summary>Along the axis: ColumnHeaders(column) or RowHeaders(row), in the first header row or column.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As Header
        Get
            If _kind = HeaderKind.Row Then Return New Header(Me, 0, index)
            Return New Header(Me, index, 0)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As Header
        Get
            Return New Header(Me, column, row)
        End Get
    End Property

    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
            _sheet.RefreshHeaders()
        End Set
    End Property

    Public Sub Merge(ByVal range As Range)
        Merges.Add(range)
        _sheet.RefreshHeaders()
    End Sub

    Public Event HeaderClick As ClickEventHandler

    Friend Sub RaiseHeaderClick(ByVal e As ClickEventArgs)
        RaiseEvent HeaderClick(_sheet, e)
    End Sub

    Friend Function GetCaption(ByVal column As Integer, ByVal row As Integer) As String
        Dim captions As Dictionary(Of Integer, String) = Nothing
        Dim key As Integer = Slot(column, row, captions)
        Dim result As String = Nothing
        If captions IsNot Nothing AndAlso captions.TryGetValue(key, result) Then Return result
        Return String.Empty
    End Function

    Friend Sub SetCaption(ByVal column As Integer, ByVal row As Integer, ByVal value As String)
        Dim captions As Dictionary(Of Integer, String) = Nothing
        Dim key As Integer = Slot(column, row, captions)
        If captions Is Nothing Then Return
        captions(key) = If(value, String.Empty)
        _sheet.RefreshHeaders()
    End Sub

    ''' <summary>Finds where a caption is kept: with the column, with the row, or in the corner table.</summary>
    Private Function Slot(ByVal column As Integer, ByVal row As Integer, ByRef captions As Dictionary(Of Integer, String)) As Integer
        Select Case _kind
            Case HeaderKind.Column
                If column >= 0 AndAlso column < _sheet.Columns.Count Then captions = _sheet.Columns(column).Captions
                Return row
            Case HeaderKind.Row
                If row >= 0 AndAlso row < _sheet.Rows.Count Then captions = _sheet.Rows(row).Captions
                Return column
            Case Else
                captions = _corner
                Return row * 1000 + column
        End Select
    End Function

    ''' <summary>Captions of one column (or row) joined from the first header row (or column) on, for the grid's single header.</summary>
    Friend Shared Function Joined(ByVal captions As Dictionary(Of Integer, String), ByVal separator As String) As String
        Dim parts As New List(Of String)
        For Each key As Integer In captions.Keys.OrderBy(Function(k) k)
            If Not String.IsNullOrEmpty(captions(key)) Then parts.Add(captions(key))
        Next
        Return String.Join(separator, parts)
    End Function

    Friend Function CornerText() As String
        Return Joined(_corner, " ")
    End Function
End Class

''' <summary>The rows or columns of a sheet, by index.</summary>
Public Class SheetList(Of T)
    Friend ReadOnly List As New List(Of T)

    Default Public ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return List(index)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property
End Class
