' Stand-in for the cell editors of the outside ElTabelle grid (GrapeCity.Win.ElTabelleSheet.Editors):
' each editor turns typed text into a cell value and a value into its display text.
Imports System.Globalization
Imports System.Text

Namespace Editors

    ''' <summary>Base of the cell editors.</summary>
    Public MustInherit Class GridEditor
        Implements ICloneable

        ''' <summary>The sheet whose cell is being edited with this editor, while an edit is open.</summary>
        Friend Property ActiveSheet As Sheet

        ''' <summary>Deep copy of the editor.</summary>
        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Dim copy As GridEditor = DirectCast(Me.MemberwiseClone(), GridEditor)
            copy.ActiveSheet = Nothing
            Return copy
        End Function

        ''' <summary>Display text of a value.</summary>
        Friend MustOverride Function FormatValue(ByVal value As Object) As String

        ''' <summary>Value for typed text; False when the text is not a valid value.</summary>
        Friend MustOverride Function ParseText(ByVal text As String, ByRef value As Object) As Boolean

        ''' <summary>Value as this editor stores it (e.g. numbers as Decimal).</summary>
        Friend Overridable Function Normalize(ByVal value As Object) As Object
            Return value
        End Function
    End Class

    ''' <summary>Free text.</summary>
    Public Class TextEditor
        Inherits GridEditor

        ''' <summary>Maximum length, 0 = none; counted in bytes (double-byte characters count 2) when LengthAsByte.</summary>
        Public Property MaxLength As Integer
        Public Property LengthAsByte As Boolean
        Public Property MultiLine As Boolean

        ''' <summary>Caret position in the open editor of the cell.</summary>
        Public Property SelectionStart As Integer
            Get
                Dim box As TextBoxBase = EditingBox()
                Return If(box Is Nothing, 0, box.SelectionStart)
            End Get
            Set(ByVal value As Integer)
                Dim box As TextBoxBase = EditingBox()
                If box IsNot Nothing Then box.SelectionStart = Math.Max(0, Math.Min(value, box.TextLength))
            End Set
        End Property

        Private Function EditingBox() As TextBoxBase
            If ActiveSheet Is Nothing Then Return Nothing
            Return TryCast(ActiveSheet.EditingControl, TextBoxBase)
        End Function

        Friend Function Length(ByVal text As String) As Integer
            If Not LengthAsByte Then Return text.Length
            Dim count As Integer = 0
            For Each c As Char In text
                count += If(AscW(c) < &H80 OrElse (AscW(c) >= &HFF61 AndAlso AscW(c) <= &HFF9F), 1, 2)
            Next
            Return count
        End Function

        Friend Overrides Function FormatValue(ByVal value As Object) As String
            Return If(value Is Nothing, String.Empty, value.ToString())
        End Function

        Friend Overrides Function ParseText(ByVal text As String, ByRef value As Object) As Boolean
            If MaxLength > 0 AndAlso Length(text) > MaxLength Then Return False
            value = If(String.IsNullOrEmpty(text), Nothing, text)
            Return True
        End Function
    End Class

    ''' <summary>Number pattern with the texts around it (format pattern as for Decimal.ToString).</summary>
    Public Class NumberFormat
        Private _format, _positivePrefix, _positiveSuffix, _negativePrefix, _negativeSuffix, _zero, _null As String

        Public Sub New(ByVal format As String, ByVal positivePrefix As String, ByVal positiveSuffix As String, ByVal negativePrefix As String, ByVal negativeSuffix As String, ByVal zero As String, ByVal null As String)
            _format = format
            _positivePrefix = positivePrefix
            _positiveSuffix = positiveSuffix
            _negativePrefix = negativePrefix
            _negativeSuffix = negativeSuffix
            _zero = zero
            _null = null
        End Sub

        Public ReadOnly Property Format As String
            Get
                Return _format
            End Get
        End Property
        Public ReadOnly Property PositivePrefix As String
            Get
                Return _positivePrefix
            End Get
        End Property
        Public ReadOnly Property PositiveSuffix As String
            Get
                Return _positiveSuffix
            End Get
        End Property
        Public ReadOnly Property NegativePrefix As String
            Get
                Return _negativePrefix
            End Get
        End Property
        Public ReadOnly Property NegativeSuffix As String
            Get
                Return _negativeSuffix
            End Get
        End Property
        Public ReadOnly Property Zero As String
            Get
                Return _zero
            End Get
        End Property
        Public ReadOnly Property Null As String
            Get
                Return _null
            End Get
        End Property

        Friend Function Apply(ByVal value As Object) As String
            If value Is Nothing Then Return If(_null, String.Empty)
            Dim number As Decimal = Convert.ToDecimal(value, CultureInfo.InvariantCulture)
            If number = 0D AndAlso Not String.IsNullOrEmpty(_zero) Then Return _zero
            Dim pattern As String = If(String.IsNullOrEmpty(_format), "0.##########", _format)
            Dim digits As String = Math.Abs(number).ToString(pattern, CultureInfo.InvariantCulture)
            If digits = String.Empty Then digits = "0"
            If number < 0D Then
                Return If(_negativePrefix, "-") & digits & _negativeSuffix
            End If
            Return _positivePrefix & digits & _positiveSuffix
        End Function
    End Class

    ''' <summary>Numbers (values are Decimal) between MinValue and MaxValue.</summary>
    Public Class NumberEditor
        Inherits GridEditor

        Public Property MinValue As Decimal = -999999999D
        Public Property MaxValue As Decimal = 999999999D
        Public Property Format As NumberFormat = New NumberFormat("#########0", "", "", "-", "", "", "")
        Public Property DisplayFormat As NumberFormat = New NumberFormat("#########0", "", "", "-", "", "", "")
        Public Property DecimalPoint As Char = "."c
        Public Property Separator As Char = ","c

        Friend Overrides Function FormatValue(ByVal value As Object) As String
            value = Normalize(value)
            If value IsNot Nothing AndAlso Not TypeOf value Is Decimal Then Return value.ToString()
            Return DisplayFormat.Apply(value)
        End Function

        Friend Overrides Function Normalize(ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is Decimal Then Return value
            If TypeOf value Is String Then
                Dim parsed As Object = Nothing
                If ParseText(CStr(value), parsed) Then Return parsed
                Return value
            End If
            If TypeOf value Is IConvertible AndAlso Not TypeOf value Is Boolean Then
                Try
                    Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
                Catch ex As Exception
                End Try
            End If
            Return value
        End Function

        Friend Overrides Function ParseText(ByVal text As String, ByRef value As Object) As Boolean
            Dim t As String = If(text, String.Empty).Trim()
            If t = String.Empty Then
                value = Nothing
                Return True
            End If
            For Each affix As String In {Format.PositivePrefix, Format.PositiveSuffix, DisplayFormat.PositivePrefix, DisplayFormat.PositiveSuffix}
                If Not String.IsNullOrEmpty(affix) Then t = t.Replace(affix, String.Empty)
            Next
            t = t.Replace(Separator.ToString(), String.Empty).Replace(DecimalPoint, "."c)
            Dim number As Decimal
            If Not Decimal.TryParse(t, NumberStyles.Number, CultureInfo.InvariantCulture, number) Then Return False
            If number < MinValue OrElse number > MaxValue Then Return False
            value = number
            Return True
        End Function
    End Class

    ''' <summary>Pattern of a masked or fixed text: Null is shown for an empty value.</summary>
    Public Class MaskFormat
        Private _pattern, _null, _nonFocusNull As String

        Public Sub New(ByVal pattern As String, ByVal null As String, ByVal nonFocusNull As String)
            _pattern = pattern
            _null = null
            _nonFocusNull = nonFocusNull
        End Sub

        Public ReadOnly Property Pattern As String
            Get
                Return _pattern
            End Get
        End Property
        Public ReadOnly Property Null As String
            Get
                Return _null
            End Get
        End Property
        Public ReadOnly Property NonFocusNull As String
            Get
                Return _nonFocusNull
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Text typed against a mask. A pattern of "_" positions and "." separators (an address) holds
    ''' as value the characters of its positions, a space for an empty one, and shows them laid into
    ''' the pattern with "_" for the empty ones ("1921681  10 " shows "192.168.1__.10_"); typed text
    ''' fills each part's positions from the left. Any other pattern's value is the text.
    ''' </summary>
    Public Class MaskEditor
        Inherits GridEditor

        Public Property Format As MaskFormat = New MaskFormat(String.Empty, String.Empty, String.Empty)

        Private ReadOnly Property Parts As String()
            Get
                Dim pattern As String = If(Format.Pattern, String.Empty)
                If Not pattern.Contains("_") OrElse pattern.Trim("_"c, "."c) <> String.Empty Then Return Nothing
                Return pattern.Split("."c)
            End Get
        End Property

        Friend Overrides Function FormatValue(ByVal value As Object) As String
            If value Is Nothing OrElse value.ToString() = String.Empty Then Return If(Format.NonFocusNull, String.Empty)
            Dim raw As String = value.ToString()
            Dim patternParts As String() = Parts
            If patternParts Is Nothing OrElse raw.Length <> Format.Pattern.Count(Function(c) c = "_"c) Then Return raw
            Dim shown As New List(Of String)
            For Each part As String In patternParts
                shown.Add(raw.Substring(0, part.Length).Replace(" "c, "_"c))
                raw = raw.Substring(part.Length)
            Next
            Return String.Join(".", shown)
        End Function

        Friend Overrides Function ParseText(ByVal text As String, ByRef value As Object) As Boolean
            value = If(String.IsNullOrEmpty(text), Nothing, text)
            Dim typed As String() = If(text, String.Empty).Split("."c)
            Dim patternParts As String() = Parts
            If value IsNot Nothing AndAlso patternParts IsNot Nothing AndAlso typed.Length = patternParts.Length Then
                value = String.Concat(typed.Select(Function(t, i) Left(t.Replace("_", String.Empty), patternParts(i).Length).PadRight(patternParts(i).Length)))
            End If
            Return True
        End Function
    End Class

    Public Enum TargetMember
        Value
        DisplayString
    End Enum

    Public Enum Visibility
        Visible
        Invisibled
    End Enum

    ''' <summary>One choice of a combo: Value is stored in the cell, Content is shown.</summary>
    Public Class ComboItem
        Implements ICloneable

        Public Sub New()
        End Sub

        Public Property Value As Object
        Public Property Content As Object

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Public Overrides Function ToString() As String
            Return If(Content Is Nothing, String.Empty, Content.ToString())
        End Function
    End Class

    Public Class ComboItemCollection
        Inherits System.Collections.CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As ComboItem
            Get
                Return DirectCast(List(index), ComboItem)
            End Get
        End Property

        Public Function Add(ByVal item As ComboItem) As Integer
            Return List.Add(item)
        End Function

        Public Sub AddRange(ByVal items As ComboItem())
            For Each item As ComboItem In items
                List.Add(item)
            Next
        End Sub

        Public Sub Remove(ByVal item As ComboItem)
            List.Remove(item)
        End Sub
    End Class

    ''' <summary>Drop-down list of ComboItems. The cell value is the chosen item's Value (its index when ValueAsIndex).</summary>
    Public Class SuperiorComboEditor
        Inherits GridEditor

        Private _items As New ComboItemCollection()

        Public ReadOnly Property Items As ComboItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property ValueAsIndex As Boolean
        Public Property ShowDropDown As Visibility = Visibility.Visible
        ''' <summary>When its pattern is set, the pattern is shown as the text of a cell that holds none of the items.</summary>
        Public Property Format As MaskFormat

        Public Overrides Function Clone() As Object
            Dim copy As SuperiorComboEditor = DirectCast(MyBase.Clone(), SuperiorComboEditor)
            copy._items = New ComboItemCollection()
            For Each item As ComboItem In _items
                copy._items.Add(DirectCast(item.Clone(), ComboItem))
            Next
            Return copy
        End Function

        Public Function FindStringExact(ByVal text As String, ByVal target As TargetMember) As Integer
            For i As Integer = 0 To _items.Count - 1
                Dim member As Object = If(target = TargetMember.DisplayString, _items(i).Content, _items(i).Value)
                If member IsNot Nothing AndAlso String.Equals(member.ToString(), text, StringComparison.Ordinal) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>Index of the item holding the value, -1 if none.</summary>
        Friend Function IndexOfValue(ByVal value As Object) As Integer
            If value Is Nothing Then Return -1
            If ValueAsIndex Then
                Dim index As Integer
                If Integer.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), index) AndAlso index >= 0 AndAlso index < _items.Count Then Return index
                Return -1
            End If
            For i As Integer = 0 To _items.Count - 1
                If SameValue(_items(i).Value, value) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            If a.Equals(b) Then Return True
            If IsNumber(a) AndAlso IsNumber(b) Then Return Convert.ToDecimal(a) = Convert.ToDecimal(b)
            Return String.Equals(a.ToString(), b.ToString(), StringComparison.Ordinal)
        End Function

        Private Shared Function IsNumber(ByVal v As Object) As Boolean
            Return TypeOf v Is [Enum] OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is UInteger OrElse TypeOf v Is UShort OrElse TypeOf v Is ULong OrElse TypeOf v Is SByte
        End Function

        Friend Overrides Function Normalize(ByVal value As Object) As Object
            Dim index As Integer = IndexOfValue(value)
            If index < 0 Then Return value
            Return If(ValueAsIndex, CObj(index), _items(index).Value)
        End Function

        Friend Overrides Function FormatValue(ByVal value As Object) As String
            Dim index As Integer = IndexOfValue(value)
            If index >= 0 Then Return _items(index).ToString()
            If Me.Format IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.Format.Pattern) Then Return Me.Format.Pattern
            Return If(value Is Nothing, String.Empty, value.ToString())
        End Function

        Friend Overrides Function ParseText(ByVal text As String, ByRef value As Object) As Boolean
            If String.IsNullOrEmpty(text) Then
                value = Nothing
                Return True
            End If
            Dim index As Integer = FindStringExact(text, TargetMember.DisplayString)
            If index < 0 Then Return False
            value = If(ValueAsIndex, CObj(index), _items(index).Value)
            Return True
        End Function
    End Class

End Namespace
