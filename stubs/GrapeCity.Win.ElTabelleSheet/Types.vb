' Stand-in for the value types, enums and event arguments of the outside ElTabelle grid
' (GrapeCity.Win.ElTabelleSheet): only those the parts use.
Imports System.ComponentModel

''' <summary>A cell address, column first. The default value is empty (no cell).</summary>
Public Structure Position
    Private _column As Integer
    Private _row As Integer
    Private _set As Boolean

    Public Sub New(ByVal column As Integer, ByVal row As Integer)
        _column = column
        _row = row
        _set = True
    End Sub

    Public Shared ReadOnly Property Empty As Position
        Get
            Return New Position(-1, -1)
        End Get
    End Property

    Public Property Column As Integer
        Get
            Return If(_set, _column, -1)
        End Get
        Set(ByVal value As Integer)
            _column = value
            If Not _set Then _row = -1
            _set = True
        End Set
    End Property

    Public Property Row As Integer
        Get
            Return If(_set, _row, -1)
        End Get
        Set(ByVal value As Integer)
            _row = value
            If Not _set Then _column = -1
            _set = True
        End Set
    End Property

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Column < 0 OrElse Row < 0
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("({0},{1})", Column, Row)
    End Function
End Structure

Public Enum RangeStyle
    Cell
    Row
    Column
End Enum

''' <summary>A block of cells: columns LeftColumn..RightColumn, rows TopRow..BottomRow (inclusive).</summary>
Public Class Range
    Private _left As Integer = -1
    Private _top As Integer = -1
    Private _right As Integer = -1
    Private _bottom As Integer = -1
    Private _style As RangeStyle = RangeStyle.Cell

    ''' <summary>An empty range.</summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Me.New(left, top, right, bottom, RangeStyle.Cell)
    End Sub

    Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer, ByVal style As RangeStyle)
        _left = Math.Min(left, right)
        _right = Math.Max(left, right)
        _top = Math.Min(top, bottom)
        _bottom = Math.Max(top, bottom)
        _style = style
    End Sub

    ''' <summary>A whole-row reference written 1-based as "n:m" (e.g. "3:3" is the fourth row).</summary>
    Public Sub New(ByVal reference As String)
        Dim parts As String() = reference.Split(":"c)
        Dim first As Integer = Integer.Parse(parts(0).Trim()) - 1
        Dim last As Integer = If(parts.Length > 1, Integer.Parse(parts(1).Trim()) - 1, first)
        _top = Math.Min(first, last)
        _bottom = Math.Max(first, last)
        _left = 0
        _right = Integer.MaxValue
        _style = RangeStyle.Row
    End Sub

    Public ReadOnly Property LeftColumn As Integer
        Get
            Return _left
        End Get
    End Property
    Public ReadOnly Property TopRow As Integer
        Get
            Return _top
        End Get
    End Property
    Public ReadOnly Property RightColumn As Integer
        Get
            Return _right
        End Get
    End Property
    Public ReadOnly Property BottomRow As Integer
        Get
            Return _bottom
        End Get
    End Property
    Public ReadOnly Property Style As RangeStyle
        Get
            Return _style
        End Get
    End Property
    Public ReadOnly Property RowCount As Integer
        Get
            Return If(IsEmpty, 0, _bottom - _top + 1)
        End Get
    End Property
    Public ReadOnly Property ColumnCount As Integer
        Get
            Return If(IsEmpty, 0, _right - _left + 1)
        End Get
    End Property
    ''' <summary>The top-left cell.</summary>
    Public ReadOnly Property Position As Position
        Get
            Return New Position(_left, _top)
        End Get
    End Property
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return _top < 0 OrElse _left < 0
        End Get
    End Property

    Friend Function Contains(ByVal column As Integer, ByVal row As Integer) As Boolean
        Return Not IsEmpty AndAlso column >= _left AndAlso column <= _right AndAlso row >= _top AndAlso row <= _bottom
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("({0},{1})-({2},{3})", _left, _top, _right, _bottom)
    End Function
End Class

''' <summary>A sort's order. Its first value is Ascending: the designers' CType(0, SortOrder) marks the rows in the order they were
''' loaded, which the indoor sheet's Up and Down take for the zone order.</summary>
Public Enum SortOrder
    Ascending = 0
    Descending = 1
    None = 2
End Enum

''' <summary>One key of a row sort.</summary>
Public Class SortItem
    Private _column As Integer
    Private _order As SortOrder
    Private _comparer As IComparer

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder, ByVal comparer As IComparer)
        _column = column
        _order = order
        _comparer = comparer
    End Sub

    ''' <summary>The Boolean is kept for the callers' signature (they pass False): values are compared as values.</summary>
    Public Sub New(ByVal column As Integer, ByVal caseSensitive As Boolean, ByVal order As SortOrder)
        Me.New(column, order, Nothing)
    End Sub

    Public ReadOnly Property Column As Integer
        Get
            Return _column
        End Get
    End Property
    Public ReadOnly Property Order As SortOrder
        Get
            Return _order
        End Get
    End Property
    Public ReadOnly Property Comparer As IComparer
        Get
            Return _comparer
        End Get
    End Property
End Class

''' <summary>Actions a ShortCut runs. Callers also pass other values cast from Integer.</summary>
Public Enum KeyAction
    CancelEdit = 8
    ''' <summary>Commits the open cell edit (the zone sheet runs it as CType(16, KeyAction) when a block is selected).</summary>
    EndEdit = 16
End Enum

Public Enum CellNotifyEvents
    ValueChanged
    Click
    EditValueInvalid
End Enum

Public Enum AlignHorizontal
    General
    Left
    Center
    Right
End Enum

Public Enum SheetArea
    None
    Cells
    ColumnHeaders
    RowHeaders
    CornerHeaders
End Enum

Public Enum CellInfo
    Value
    Text
    Editor
    Enabled
    Tag
End Enum

Public Enum BlocksType
    ''' <summary>The block of the current selection.</summary>
    [Select]
    ''' <summary>Every selected block.</summary>
    Selection
End Enum

Public Enum ClippingAction
    Cut
    Copy
    Paste
End Enum

<Flags()>
Public Enum DataTransferMode
    Value = 1
    Format = 2
    Copy = Value Or Format
End Enum

Public Enum ActionType
    NoAction
    Copy
    Fill
End Enum

Public Class ValueChangedEventArgs
    Inherits EventArgs
    Private _position As Position
    Public Sub New(ByVal position As Position)
        _position = position
    End Sub
    Public ReadOnly Property Position As Position
        Get
            Return _position
        End Get
    End Property
End Class
Public Delegate Sub ValueChangedEventHandler(ByVal sender As Object, ByVal e As ValueChangedEventArgs)

''' <summary>Before a cell value changes: Value may be replaced, Cancel keeps the old value.</summary>
Public Class ValueChangingEventArgs
    Inherits CancelEventArgs
    Private _position As Position
    Private _oldValue As Object
    Public Sub New(ByVal position As Position, ByVal oldValue As Object, ByVal value As Object)
        _position = position
        _oldValue = oldValue
        Me.Value = value
    End Sub
    Public ReadOnly Property Position As Position
        Get
            Return _position
        End Get
    End Property
    Public ReadOnly Property OldValue As Object
        Get
            Return _oldValue
        End Get
    End Property
    Public Property Value As Object
End Class
Public Delegate Sub ValueChangingEventHandler(ByVal sender As Object, ByVal e As ValueChangingEventArgs)

Public Class ClickEventArgs
    Inherits EventArgs
    Private _column As Integer
    Private _row As Integer
    Public Sub New(ByVal column As Integer, ByVal row As Integer)
        _column = column
        _row = row
    End Sub
    Public ReadOnly Property Column As Integer
        Get
            Return _column
        End Get
    End Property
    Public ReadOnly Property Row As Integer
        Get
            Return _row
        End Get
    End Property
End Class
Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As ClickEventArgs)

''' <summary>Raised when typed text is not a valid value: Cancel keeps the editor open, Restore puts the old value back.</summary>
Public Class InvalidEventArgs
    Inherits CancelEventArgs
    Public Property Restore As Boolean = True
End Class

Public Class CellNotifyEventArgs
    Inherits EventArgs
    Private _name As CellNotifyEvents
    Private _position As Position
    Private _cellEvent As EventArgs
    Public Sub New(ByVal name As CellNotifyEvents, ByVal position As Position, ByVal cellEvent As EventArgs)
        _name = name
        _position = position
        _cellEvent = cellEvent
    End Sub
    Public ReadOnly Property Name As CellNotifyEvents
        Get
            Return _name
        End Get
    End Property
    Public ReadOnly Property Position As Position
        Get
            Return _position
        End Get
    End Property
    Public ReadOnly Property CellEvent As EventArgs
        Get
            Return _cellEvent
        End Get
    End Property
End Class
Public Delegate Sub CellNotifyEventHandler(ByVal sender As Object, ByVal e As CellNotifyEventArgs)

Public Class EnterEditEventArgs
    Inherits EventArgs
End Class
Public Delegate Sub EnterEditEventHandler(ByVal sender As Object, ByVal e As EnterEditEventArgs)

Public Class LeaveEditEventArgs
    Inherits CancelEventArgs
End Class
Public Delegate Sub LeaveEditEventHandler(ByVal sender As Object, ByVal e As LeaveEditEventArgs)

Public Class BlockSelectedEventArgs
    Inherits EventArgs
End Class
Public Delegate Sub BlockSelectedEventHandler(ByVal sender As Object, ByVal e As BlockSelectedEventArgs)

''' <summary>Resized span: Count columns or rows from Start, now Size pixels each.</summary>
Public Class SpanSize
    Private _start As Integer
    Private _count As Integer
    Private _size As Integer
    Public Sub New(ByVal start As Integer, ByVal count As Integer, ByVal size As Integer)
        _start = start
        _count = count
        _size = size
    End Sub
    Public ReadOnly Property Start As Integer
        Get
            Return _start
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            Return _count
        End Get
    End Property
    Public ReadOnly Property Size As Integer
        Get
            Return _size
        End Get
    End Property
End Class

Public Class ResizedEventArgs
    Inherits EventArgs
    Private _spanSize As SpanSize
    Public Sub New(ByVal spanSize As SpanSize)
        _spanSize = spanSize
    End Sub
    Public ReadOnly Property SpanSize As SpanSize
        Get
            Return _spanSize
        End Get
    End Property
End Class
Public Delegate Sub ResizedEventHandler(ByVal sender As Object, ByVal e As ResizedEventArgs)

Public Class FillingDataEventArgs
    Inherits CancelEventArgs
    Private _original As Range
    Private _current As Range
    Public Sub New(ByVal originalRange As Range, ByVal currentRange As Range)
        _original = originalRange
        _current = currentRange
    End Sub
    Public Property ActionType As ActionType = ActionType.Copy
    Public ReadOnly Property OriginalRange As Range
        Get
            Return _original
        End Get
    End Property
    Public ReadOnly Property CurrentRange As Range
        Get
            Return _current
        End Get
    End Property
End Class
Public Delegate Sub FillingDataEventHandler(ByVal sender As Object, ByVal e As FillingDataEventArgs)

''' <summary>Ctrl+X/C/V on the sheet: Cancel skips the built-in action; Data Nothing means the clipboard text.</summary>
Public Class ClippingDataEventArgs
    Inherits CancelEventArgs
    Private _action As ClippingAction
    Public Sub New(ByVal action As ClippingAction)
        _action = action
    End Sub
    Public ReadOnly Property ClippingAction As ClippingAction
        Get
            Return _action
        End Get
    End Property
    Public Property Data As Object
End Class
Public Delegate Sub ClippingDataEventHandler(ByVal sender As Object, ByVal e As ClippingDataEventArgs)

Public Class ShortCutNotifyEventArgs
    Inherits EventArgs
    Private _position As Position
    Private _actions As KeyAction()
    Public Sub New(ByVal position As Position, ByVal actions As KeyAction())
        _position = position
        _actions = actions
    End Sub
    Public ReadOnly Property Position As Position
        Get
            Return _position
        End Get
    End Property
    Public ReadOnly Property Actions As KeyAction()
        Get
            Return _actions
        End Get
    End Property
End Class
Public Delegate Sub ShortCutNotifyEventHandler(ByVal sender As Object, ByVal e As ShortCutNotifyEventArgs)

''' <summary>A key bound to actions; ShortCutNotify is raised when the key is pressed on the sheet.</summary>
Public Class ShortCut
    Private _key As Keys
    Private _actions As KeyAction()
    Public Sub New(ByVal key As Keys, ByVal actions As KeyAction())
        _key = key
        _actions = actions
    End Sub
    Public ReadOnly Property Key As Keys
        Get
            Return _key
        End Get
    End Property
    Public ReadOnly Property Actions As KeyAction()
        Get
            Return _actions
        End Get
    End Property
    Public Event ShortCutNotify As ShortCutNotifyEventHandler
    Friend Sub RaiseNotify(ByVal sender As Object, ByVal e As ShortCutNotifyEventArgs)
        RaiseEvent ShortCutNotify(sender, e)
    End Sub
End Class

Public Class ShortCutCollection
    Inherits System.Collections.ObjectModel.Collection(Of ShortCut)
End Class

''' <summary>Drag data of the selected row blocks; also orders them by top row for Array.Sort.</summary>
Public Class DragDropRangeItem
    Implements IComparer
    Private _range As Range()
    Public Sub New(ByVal range As Range())
        _range = range
    End Sub
    Public ReadOnly Property Range As Range()
        Get
            Return _range
        End Get
    End Property
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return CType(x, Range).TopRow.CompareTo(CType(y, Range).TopRow)
    End Function
End Class
