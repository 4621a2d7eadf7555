Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' The output and input file templates of one model (the model's template file).
    ''' </summary>
    <XmlRoot("TemplateCollection")>
    Public Class TemplateCollection
        Inherits List(Of TemplateEntity)

        ''' <summary>All templates (the collection itself).</summary>
        <XmlIgnore()>
        Public ReadOnly Property Items As List(Of TemplateEntity)
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The template with the name (case-insensitive), or Nothing.</summary>
        Public Function GetTemplate(ByVal name As String) As TemplateEntity
            Return Me.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

    ''' <summary>
    ''' One file template: where and how a file is written or read, and its format items keyed by
    ''' area and column.
    ''' </summary>
    Public Class TemplateEntity

        <XmlAttribute()>
        Public Property Name As String = String.Empty

        Public Property FileName As String = String.Empty

        ''' <summary>Kind of file, e.g. ".def", ".txt"; the file managers choose the writer by it.</summary>
        Public Property Extension As String = String.Empty

        ''' <summary>What the file is made from (setting, indoor, outdoor, ...).</summary>
        Public Property SourceType As String = String.Empty

        ''' <summary>Folders (relative to the output folder or device) the file goes to.</summary>
        <XmlArrayItem("string")>
        Public Property Directory As New List(Of String)

        ''' <summary>Name of the text encoding (e.g. "utf-8", "shift_jis").</summary>
        Public Property EncodingName As String = "utf-8"

        <XmlIgnore()>
        Public Property Encoding As System.Text.Encoding
            Get
                If String.IsNullOrEmpty(Me.EncodingName) Then Return System.Text.Encoding.UTF8
                Return System.Text.Encoding.GetEncoding(Me.EncodingName)
            End Get
            Set(ByVal value As System.Text.Encoding)
                Me.EncodingName = If(value Is Nothing, String.Empty, value.WebName)
            End Set
        End Property

        ''' <summary>Field separator of a line.</summary>
        Public Property Separator As String = ","

        ''' <summary>Separator of entries (lines) within one text.</summary>
        Public Property LineSeparator As String = vbLf

        ''' <summary>Lines starting with this text are comments.</summary>
        Public Property LineComment As String = "#"

        Public Property Items As New ItemCollection

        ''' <summary>The first format item of the area, or Nothing.</summary>
        Public Function GetTemplate(ByVal area As FormatAreas) As FormatEntity
            Return Me.Items.Find(Function(x) x.Area = area)
        End Function

        ''' <summary>The format item of the area and column (key), or Nothing.</summary>
        Public Function GetTemplate(ByVal area As FormatAreas, ByVal column As String) As FormatEntity
            Return Me.Items.GetFormat(area, column)
        End Function

        ''' <summary>The value of the first format item of the area; empty when there is none.</summary>
        Public Function GetTemplateValue(ByVal area As FormatAreas) As String
            Dim item As FormatEntity = Me.GetTemplate(area)
            Return If(item Is Nothing, String.Empty, item.Value)
        End Function

        ''' <summary>The value of the format item of the area and column; empty when there is none.</summary>
        Public Function GetTemplateValue(ByVal area As FormatAreas, ByVal column As String) As String
            Return Me.Items.GetFormatValue(area, column)
        End Function

    End Class

    ''' <summary>
    ''' The format items of a template.
    ''' </summary>
    Public Class ItemCollection
        Inherits List(Of FormatEntity)

        ''' <summary>The item of the area whose column equals the key, or Nothing.</summary>
        Public Function GetFormat(ByVal area As FormatAreas, ByVal column As String) As FormatEntity
            Return Me.Find(Function(x) x.Area = area AndAlso String.Equals(x.Column, column, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The value of the item of the area and column; empty when there is none.</summary>
        Public Function GetFormatValue(ByVal area As FormatAreas, ByVal column As String) As String
            Dim item As FormatEntity = Me.GetFormat(area, column)
            Return If(item Is Nothing, String.Empty, item.Value)
        End Function

    End Class

    ''' <summary>
    ''' One format item of a template: in an area (header, detail, column, ...) under a column
    ''' key, a value (text, format string or property name), the value type and extra values.
    ''' </summary>
    Public Class FormatEntity
        Implements IComparable(Of FormatEntity)

        <XmlAttribute()>
        Public Property Area As FormatAreas

        <XmlAttribute()>
        Public Property Column As String = String.Empty

        ''' <summary>Value type ("String", "Integer", "Date", ...).</summary>
        <XmlAttribute()>
        Public Property Type As String = String.Empty

        Public Property Value As String = String.Empty

        <XmlArrayItem("string")>
        Public Property SubValue As New List(Of String)

        ''' <summary>True when Behavior decides whether the item is written.</summary>
        <XmlAttribute()>
        Public Property IsBehave As Boolean

        Public Property Behavior As String = String.Empty

        ''' <summary>Orders by area, then by column (numerically when both are numbers).</summary>
        Public Function CompareTo(ByVal other As FormatEntity) As Integer Implements IComparable(Of FormatEntity).CompareTo
            If other Is Nothing Then Return 1
            Dim result As Integer = Me.Area.CompareTo(other.Area)
            If result <> 0 Then Return result
            Dim x, y As Integer
            If Integer.TryParse(Me.Column, x) AndAlso Integer.TryParse(other.Column, y) Then
                Return x.CompareTo(y)
            End If
            Return String.Compare(Me.Column, other.Column, StringComparison.Ordinal)
        End Function

    End Class

End Namespace
