Namespace Entity
    ''' <summary>
    ''' Minimum column or row size for a grid control on a window, identified by Key.
    ''' </summary>
    Public Class SheetSizeEntity
        Implements ICloneable
        Implements IComparable
        Implements IComparable(Of SheetSizeEntity)


        ''' <summary>
        ''' Key is "WINDOW.CONTROL.column.row". Window and control are trimmed and upper-cased, so "
        ''' frmMain " with "sheet1", column "3" and no row gives "FRMMAIN.SHEET1.3.".
        ''' </summary>
        Public ReadOnly Property Key As String
            Get
                ' Key is assembled anew on every read, so it never lags behind the fields. Window
                ' "Main", control "grid", row "4" and no column give "MAIN.GRID..4".
                Dim windowKey As String = String.Empty
                If Not String.IsNullOrEmpty(_window) Then
                    ' A window of only spaces passes the empty test but trims to an empty segment,
                    ' matching Nothing.
                    windowKey = _window.Trim().ToUpperInvariant()
                End If

                Dim controlKey As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Control) Then
                    ' Upper-casing uses the invariant culture, so the segment does not change with
                    ' the user's culture settings.
                    controlKey = Me.Control.Trim().ToUpperInvariant()
                End If
                Dim columnKey As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Column) Then
                    ' Column and row go in as given, with no trim or case change. "3" and " 3" are
                    ' different keys.
                    columnKey = Me.Column
                End If
                ' A row entry and a column entry for the same grid differ in which segment is
                ' empty, for example "MAIN.GRID.3." against "MAIN.GRID..3", so the two never share
                ' a Key.
                Dim rowKey As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Row) Then
                    rowKey = Me.Row
                End If

                ' A Nothing or empty part leaves its segment empty, so Nothing and "" give the
                ' same Key.
                Return String.Format("{0}.{1}.{2}.{3}", windowKey, controlKey, columnKey, rowKey)
            End Get
        End Property

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Property "Window"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _window As String
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  画面名
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(CType(Nothing, String))> _
        Public Property Window() As String
            Set(ByVal Value As String)
                ' Setting any Key part moves the entry's sort position. A sorted
                ' SheetSizeCollection holding this entry needs sorting again before its binary
                ' search can find entries reliably.
                _window = Value
            End Set
            Get
                Return _window

            End Get
        End Property

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Property "Control"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _control As String
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  コントロール名
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(CType(Nothing, String))> _
        Public Property Control() As String
            Set(ByVal Value As String)
                _control = Value
            End Set
            Get
                Return _control
            End Get
        End Property

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Property "Column"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _column As String
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  列番号
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(CType(Nothing, String))> _
        Public Property Column() As String
            Set(ByVal Value As String)
                _column = Value
            End Set
            Get
                Return _column
            End Get
        End Property

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Field "Row"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _row As String
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  行番号
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(CType(Nothing, String))> _
        Public Property Row() As String
            Set(ByVal Value As String)
                _row = Value
            End Set
            Get
                Return _row
            End Get
        End Property

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Property "MinimumWidth"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _minimumWidth As Integer
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  最小幅
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(0)> _
        Public Property MinimumWidth() As Integer
            Set(ByVal Value As Integer)
                ' MinimumWidth is not part of Key, so it can be edited on a stored entry without
                ' re-sorting. DefaultValue 0 lets XmlSerializer leave a zero width out of the XML.
                _minimumWidth = Value
            End Set
            Get
                Return _minimumWidth
            End Get
        End Property

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Property "MinimumHeight"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _minimumHeight As Integer
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  最小高さ
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(0)> _
        Public Property MinimumHeight() As Integer
            Set(ByVal Value As Integer)
                ' MinimumHeight is also outside Key, so changing it never moves the entry within a
                ' sorted collection.
                _minimumHeight = Value
            End Set
            Get
                Return _minimumHeight
            End Get
        End Property

        ''' <summary>
        ''' All parts Nothing and both minimums 0.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Column and row stay Nothing, so the key ends in two empty segments, "W.C..". This
        ''' matches neither a column lookup such as "W.C.3." nor a row lookup such as "W.C..3".
        ''' </summary>
        Public Sub New(ByVal window As String, ByVal control As String)
            Me.New(window, control, Nothing, Nothing)
        End Sub

        Public Sub New(ByVal window As String, ByVal control As String, _
                       ByVal column As String, ByVal row As String)

            ' Stored as given. Normalisation happens only inside Key, so the properties return the
            ' caller's spelling.
            _window = window
            _control = control
            _column = column
            _row = row

            _minimumWidth = 0
            _minimumHeight = 0
        End Sub

        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements System.IComparable.CompareTo

            ' Nothing fails the TypeOf test, so it raises ArgumentException here, as any other
            ' type does.
            If TypeOf obj Is SheetSizeEntity Then
                Return Me.CompareTo(CType(obj, SheetSizeEntity))
            End If

            Throw New ArgumentException("obj")
        End Function


        ''' <summary>
        ''' Keys compare as text under the current culture, so column numbers do not sort
        ''' numerically. "FRMA.G.10." comes before "FRMA.G.2." because "1" precedes "2". The sort
        ''' and the search should run under the same culture.
        ''' </summary>
        Public Function CompareTo(ByVal other As SheetSizeEntity) As Integer _
            Implements IComparable(Of SheetSizeEntity).CompareTo

            ' Comparing against Nothing throws rather than placing Nothing first or last.
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' The order is the string order of Key. The collection's sort and binary search both
            ' rely on this.
            Return Me.Key.CompareTo(other.Key)

        End Function


        ''' <summary>
        ''' The cast always succeeds, because CloneableClone constructs a SheetSizeEntity.
        ''' </summary>
        Public Overloads Function Clone() As SheetSizeEntity
            Return CType(Me.CloneableClone(), SheetSizeEntity)
        End Function

        ''' <summary>
        ''' Copies all six fields, so the copy has the same Key and sorts at the same position.
        ''' </summary>
        Public Function CloneableClone() _
            As Object

            ' The copy starts from the parameterless constructor, with all parts Nothing and both
            ' minimums 0, before each field is overwritten.
            Dim newObj As New SheetSizeEntity()

            ' Raw field values are copied rather than Key segments, so the copy keeps the original
            ' spacing and case while producing the same Key.
            newObj.Window = Me._window
            newObj.Control = Me._control
            newObj.Column = Me._column
            newObj.Row = Me._row
            newObj.MinimumWidth = Me._minimumWidth
            newObj.MinimumHeight = Me._minimumHeight

            Return newObj

        End Function

        ''' <summary>
        ''' Private, so it is reachable only through an ICloneable reference. It gives the same copy
        ''' as Clone, typed as Object.
        ''' </summary>
        Private Overloads Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Return CloneableClone()
        End Function
    End Class
End Namespace
