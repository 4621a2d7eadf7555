Imports System.Globalization
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    ''' Base of the managers that read and write files laid out by templates.
    ''' </summary>
    Public MustInherit Class AbstractTemplateManager

        ''' <summary>The templates loaded by Load.</summary>
        Protected Property Templates As New TemplateCollection

        ''' <summary>Loads the templates of the template file.</summary>
        Public Sub Load(ByVal templatePath As String)
            Me.Templates = New TemplateManager().Load(templatePath)
        End Sub

        ''' <summary>
        ''' Converts a field read from a file to the format item's type ("Integer", "Double",
        ''' "Boolean", "Date", "Byte", "Decimal"; anything else stays text). An empty field gives
        ''' the type's default.
        ''' </summary>
        Protected Function ConvertValue(ByVal value As String, ByVal type As String) As Object
            Dim text As String = If(value, String.Empty).Trim()
            Select Case If(type, String.Empty).ToLowerInvariant()
                Case "integer", "int", "int32"
                    Return If(text.Length = 0, 0, Integer.Parse(text, CultureInfo.InvariantCulture))
                Case "long", "int64"
                    Return If(text.Length = 0, 0L, Long.Parse(text, CultureInfo.InvariantCulture))
                Case "byte"
                    Return If(text.Length = 0, CByte(0), Byte.Parse(text, CultureInfo.InvariantCulture))
                Case "double"
                    Return If(text.Length = 0, 0.0R, Double.Parse(text, CultureInfo.InvariantCulture))
                Case "decimal"
                    Return If(text.Length = 0, 0D, Decimal.Parse(text, CultureInfo.InvariantCulture))
                Case "boolean", "bool"
                    Return text = "1" OrElse String.Equals(text, "true", StringComparison.OrdinalIgnoreCase)
                Case "date", "datetime"
                    Return If(text.Length = 0, Date.MinValue, Date.Parse(text, CultureInfo.InvariantCulture))
                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Works an operation of a format item on a value: "add"/"sub"/"mul"/"div" with
        ''' SubValue(0), "format" with the format string SubValue(0), "const" gives SubValue(0),
        ''' "pad" pads to SubValue(0) characters with SubValue(1) (default "0"). With
        ''' <paramref name="isRead"/> the arithmetic is undone (reading a file). Unknown
        ''' operations return the value unchanged.
        ''' </summary>
        Protected Function ManufactureValue(ByVal item As String, ByVal current As Object, ByVal subValue As List(Of String), ByVal isRead As Boolean) As Object
            Dim arg As String = If(subValue IsNot Nothing AndAlso subValue.Count > 0, subValue(0), String.Empty)
            Select Case If(item, String.Empty).Trim().ToLowerInvariant()
                Case "add"
                    Return Calc(current, arg, If(isRead, -1, 1), False)
                Case "sub"
                    Return Calc(current, arg, If(isRead, 1, -1), False)
                Case "mul"
                    Return Calc(current, arg, If(isRead, -1, 1), True)
                Case "div"
                    Return Calc(current, arg, If(isRead, 1, -1), True)
                Case "format"
                    If isRead OrElse current Is Nothing Then Return current
                    Return String.Format(CultureInfo.InvariantCulture, "{0:" & arg & "}", current)
                Case "const"
                    Return arg
                Case "pad"
                    Dim padChar As Char = If(subValue IsNot Nothing AndAlso subValue.Count > 1 AndAlso subValue(1).Length > 0, subValue(1)(0), "0"c)
                    Return Convert.ToString(current, CultureInfo.InvariantCulture).PadLeft(CInt(arg), padChar)
                Case Else
                    Return current
            End Select
        End Function

        Private Shared Function Calc(ByVal current As Object, ByVal arg As String, ByVal direction As Integer, ByVal isProduct As Boolean) As Object
            Dim value As Double = Convert.ToDouble(If(current, 0), CultureInfo.InvariantCulture)
            Dim operand As Double = Double.Parse(arg, CultureInfo.InvariantCulture)
            If isProduct Then
                Return If(direction > 0, value * operand, value / operand)
            End If
            Return value + direction * operand
        End Function

    End Class

End Namespace
