Namespace Entity
    ''' <summary>
    ''' Input byte limit for a grid cell or value on a window, identified by a five-part Key.
    ''' </summary>
    Public Class SheetInputEntity
        Implements ICloneable
        Implements IComparable
        Implements IComparable(Of SheetInputEntity)


        ''' <summary>
        ''' Key is rebuilt from the current fields on every read and is never stored, so it always
        ''' matches the latest property values. For example, window " frmEdit ", control "grid",
        ''' column "2", row "5" and value number "1" give "FRMEDIT.GRID.2.5.1".
        ''' </summary>
        Public ReadOnly Property Key As String
            Get
                Dim windowKey As String = String.Empty
                If Not String.IsNullOrEmpty(_window) Then
                    ' A window made only of spaces passes the empty test but trims to an empty
                    ' segment, the same as Nothing. Also " frmEdit" and "FRMEDIT" give the same
                    ' segment.
                    windowKey = _window.Trim().ToUpperInvariant()
                End If

                Dim controlKey As String = String.Empty
                ' Control gets the same trim and invariant upper-casing as Window, so a lookup
                ' matches a stored entry whatever its case or surrounding spaces.
                If Not String.IsNullOrEmpty(Me.Control) Then
                    controlKey = Me.Control.Trim().ToUpperInvariant()
                End If
                Dim columnKey As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Column) Then
                    ' Column, row and value number go in as given, with no trim or case change, so
                    ' lookups must use the same spelling as the stored entry.
                    columnKey = Me.Column
                End If
                Dim rowKey As String = String.Empty
                If Not String.IsNullOrEmpty(Me.Row) Then
                    rowKey = Me.Row
                End If
                Dim valueNoKey As String = String.Empty
                If Not String.IsNullOrEmpty(Me.ValueNo) Then
                    valueNoKey = Me.ValueNo
                End If

                ' A Nothing or empty part leaves its segment empty, so Nothing and "" give the
                ' same Key.
                Return String.Format("{0}.{1}.{2}.{3}.{4}", windowKey, controlKey, columnKey, rowKey, valueNoKey)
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
                ' Changing Window, Control, Column, Row or ValueNo changes Key and so the sort
                ' position. An entry already held in a sorted SheetInputCollection then leaves it
                ' out of order until it is sorted again, and GetEntity may miss entries meanwhile.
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

        'Field "ValueNo"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _valueNo As String
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  変数番号 20130711
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(CType(Nothing, String))> _
        Public Property ValueNo() As String
            Set(ByVal Value As String)
                _valueNo = Value
            End Set
            Get
                Return _valueNo
            End Get
        End Property


        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'Property "LimitInputByte"
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        Private _limitInputByte As Integer
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        '  LimitInputByte
        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        <System.ComponentModel.DefaultValueAttribute(0)> _
        Public Property LimitInputByte() As Integer
            Set(ByVal Value As Integer)
                ' LimitInputByte is not part of Key, so it can change on a stored entry without
                ' disturbing the collection's order. With DefaultValue 0, XmlSerializer leaves a
                ' zero limit out of the XML, and reading it back yields the constructor's 0.
                _limitInputByte = Value
            End Set
            Get
                Return _limitInputByte
            End Get
        End Property

        Public Sub New()
            ' All parts Nothing and LimitInputByte 0.
            Me.New(Nothing, Nothing, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Column, row and value number stay Nothing, so this entry matches only lookups that also
        ''' leave those three parts empty, as in "FRMEDIT.GRID...".
        ''' </summary>
        Public Sub New(ByVal window As String, ByVal control As String)
            Me.New(window, control, Nothing, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' The value number stays Nothing, so the Key's last segment is empty and only lookups
        ''' without a value number match.
        ''' </summary>
        Public Sub New(ByVal window As String, ByVal control As String, _
                       ByVal column As String, ByVal row As String)
            Me.New(window, control, column, row, Nothing)
        End Sub
        Public Sub New(ByVal window As String, ByVal control As String, _
                        ByVal column As String, ByVal row As String, ByVal valueNo As String)
            ' Values are stored exactly as given. Trimming and upper-casing happen only when Key
            ' is read, so Window and Control still return the original spelling.
            _window = window
            _control = control
            _column = column
            _row = row
            _valueNo = valueNo
            _limitInputByte = 0
        End Sub

        Public Function CompareTo(ByVal obj As Object) As Integer _
            Implements System.IComparable.CompareTo

            ' TypeOf is False for Nothing, so a Nothing argument also ends in ArgumentException
            ' rather than ArgumentNullException.
            If TypeOf obj Is SheetInputEntity Then
                Return Me.CompareTo(CType(obj, SheetInputEntity))
            End If

            Throw New ArgumentException("obj")
        End Function


        ''' <summary>
        ''' String.CompareTo compares with the current culture, so the collection should be sorted
        ''' and searched under the same culture for GetEntity to find entries.
        ''' </summary>
        Public Function CompareTo(ByVal other As SheetInputEntity) As Integer _
            Implements IComparable(Of SheetInputEntity).CompareTo

            ' Comparing against Nothing throws here instead of ordering Nothing before or after
            ' other entries.
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' The order is the string order of Key. The collection's binary search depends on it.
            Return Me.Key.CompareTo(other.Key)

        End Function

        ''' <summary>
        ''' The cast cannot fail, because CloneableClone always builds a SheetInputEntity.
        ''' </summary>
        Public Overloads Function Clone() As SheetInputEntity
            Return CType(Me.CloneableClone(), SheetInputEntity)
        End Function

        ''' <summary>
        ''' Copies all six fields, so the copy has the same Key and sorts at the same position.
        ''' </summary>
        Public Function CloneableClone() _
            As Object

            ' The parameterless constructor starts the copy with all parts Nothing and limit 0,
            ' and each field is then overwritten.
            Dim newObj As New SheetInputEntity()

            ' Raw field values are copied, not the normalised Key segments, so spaces and case in
            ' Window and Control survive in the copy.
            newObj.Window = Me._window
            newObj.Control = Me._control
            newObj.Column = Me._column
            newObj.Row = Me._row
            newObj.ValueNo = Me._valueNo
            newObj.LimitInputByte = Me._limitInputByte

            Return newObj

        End Function

        ''' <summary>
        ''' Being private, this is reached only through an ICloneable reference, and it returns the
        ''' same kind of copy as Clone.
        ''' </summary>
        Private Overloads Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Return CloneableClone()
        End Function
    End Class
End Namespace
