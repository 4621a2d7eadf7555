' Stand-in for the layout blob of the outside ElTabelle grid (GrapeCity.Win.ElTabelleSheet.SheetData).
' Here the layout is plain text, one entry a line, so a form's .resx holds it as a string that the
' SheetDataConverter reads:
'   sheet: rows=12; columns=3
'   column 1: caption=Value; width=120; editor=combo; items=0=Off|1=On
'   columnheader 1,1: caption=Second header row
'   rowheader 0,4: caption=Port
'   cell 1,4: editor=number; min=0; max=65535; value=47808
'   row 4: hidden=true
'   merge 0,4,0,7          (cells: left,top,right,bottom)
'   headermerge column 2,0,4,0
'   corner 0,0: caption=No.
' Editors: editor=text (maxlength, bytes, multiline), number (min, max, format, decimals),
' combo (items=value=content|..., valueasindex), mask (mask). Item values True/False are Boolean,
' whole numbers Integer, anything else (or "quoted") String. Lines starting with # are comments.
Imports System.ComponentModel
Imports System.Globalization
Imports GrapeCity.Win.ElTabelleSheet.Editors

<TypeConverter(GetType(SheetDataConverter)), Serializable()>
Public Class SheetData
    Private ReadOnly _text As String

    Public Sub New(ByVal text As String)
        _text = If(text, String.Empty)
    End Sub

    Public Overrides Function ToString() As String
        Return _text
    End Function

    Private Shared Function Fields(ByVal text As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each part As String In text.Split(";"c)
            Dim eq As Integer = part.IndexOf("="c)
            If eq < 0 Then Continue For
            result(part.Substring(0, eq).Trim()) = part.Substring(eq + 1).Trim()
        Next
        Return result
    End Function

    Private Shared Function Numbers(ByVal text As String) As Integer()
        Return text.Split(","c).Select(Function(s) Integer.Parse(s.Trim(), CultureInfo.InvariantCulture)).ToArray()
    End Function

    Private Shared Function Flag(ByVal f As Dictionary(Of String, String), ByVal key As String, ByVal fallback As Boolean) As Boolean
        Return If(f.ContainsKey(key), Boolean.Parse(f(key)), fallback)
    End Function

    ''' <summary>Item or cell value written as text: True/False, a whole number, or a (quoted) string.</summary>
    Friend Shared Function TypedValue(ByVal text As String) As Object
        Dim t As String = text.Trim()
        If t.Length >= 2 AndAlso t.StartsWith("""") AndAlso t.EndsWith("""") Then Return t.Substring(1, t.Length - 2)
        Dim b As Boolean
        If Boolean.TryParse(t, b) Then Return b
        Dim i As Integer
        If Integer.TryParse(t, NumberStyles.Integer, CultureInfo.InvariantCulture, i) Then Return i
        Return t
    End Function

    Private Shared Function MakeEditor(ByVal f As Dictionary(Of String, String)) As GridEditor
        If Not f.ContainsKey("editor") Then Return Nothing
        Select Case f("editor").ToLowerInvariant()
            Case "number"
                Dim editor As New NumberEditor()
                If f.ContainsKey("min") Then editor.MinValue = Decimal.Parse(f("min"), CultureInfo.InvariantCulture)
                If f.ContainsKey("max") Then editor.MaxValue = Decimal.Parse(f("max"), CultureInfo.InvariantCulture)
                If f.ContainsKey("format") Then
                    editor.Format = New NumberFormat(f("format"), "", "", "-", "", "", "")
                    editor.DisplayFormat = New NumberFormat(f("format"), "", "", "-", "", "", "")
                End If
                Return editor
            Case "combo"
                Dim editor As New SuperiorComboEditor()
                editor.ValueAsIndex = Flag(f, "valueasindex", False)
                If f.ContainsKey("items") AndAlso f("items") <> String.Empty Then
                    For Each entry As String In f("items").Split("|"c)
                        Dim eq As Integer = entry.IndexOf("="c)
                        Dim item As New ComboItem()
                        item.Value = TypedValue(If(eq < 0, entry, entry.Substring(0, eq)))
                        item.Content = If(eq < 0, entry, entry.Substring(eq + 1))
                        editor.Items.Add(item)
                    Next
                End If
                Return editor
            Case "mask"
                Dim editor As New MaskEditor()
                If f.ContainsKey("mask") Then editor.Format = New MaskFormat(f("mask"), String.Empty, String.Empty)
                Return editor
            Case Else
                Dim editor As New TextEditor()
                If f.ContainsKey("maxlength") Then editor.MaxLength = Integer.Parse(f("maxlength"), CultureInfo.InvariantCulture)
                editor.LengthAsByte = Flag(f, "bytes", False)
                editor.MultiLine = Flag(f, "multiline", False)
                Return editor
        End Select
    End Function

    ''' <summary>Builds the sheet's columns, rows, headers, editors and merges from the text.</summary>
    Friend Sub ApplyTo(ByVal sheet As Sheet)
        Dim lineNo As Integer = 0
        For Each rawLine As String In _text.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            lineNo += 1
            Dim line As String = rawLine.Trim()
            If line = String.Empty OrElse line.StartsWith("#") Then Continue For
            Try
                Dim colon As Integer = line.IndexOf(":"c)
                Dim head As String = If(colon < 0, line, line.Substring(0, colon)).Trim()
                Dim f As Dictionary(Of String, String) = Fields(If(colon < 0, String.Empty, line.Substring(colon + 1)))
                Dim space As Integer = head.IndexOf(" "c)
                Dim kind As String = If(space < 0, head, head.Substring(0, space)).ToLowerInvariant()
                Dim args As String = If(space < 0, String.Empty, head.Substring(space + 1).Trim())
                Select Case kind
                    Case "sheet"
                        If f.ContainsKey("columns") Then sheet.MaxColumns = Integer.Parse(f("columns"), CultureInfo.InvariantCulture)
                        If f.ContainsKey("rows") Then sheet.MaxRows = Integer.Parse(f("rows"), CultureInfo.InvariantCulture)
                        If f.ContainsKey("rowheaders") Then sheet.RowHeaders.Visible = Boolean.Parse(f("rowheaders"))
                    Case "column"
                        Dim column As Column = sheet.Columns(Numbers(args)(0))
                        Dim editor As GridEditor = MakeEditor(f)
                        If editor IsNot Nothing Then column.Editor = editor
                        If f.ContainsKey("caption") Then sheet.ColumnHeaders(column.Index, 0).Caption = f("caption")
                        If f.ContainsKey("width") Then column.Width = Integer.Parse(f("width"), CultureInfo.InvariantCulture)
                        column.Hidden = Flag(f, "hidden", column.Hidden)
                        column.Lock = Flag(f, "lock", column.Lock)
                        column.Enabled = Flag(f, "enabled", column.Enabled)
                        If f.ContainsKey("align") Then column.AlignHorizontal = DirectCast([Enum].Parse(GetType(AlignHorizontal), f("align"), True), AlignHorizontal)
                    Case "columnheader"
                        Dim n As Integer() = Numbers(args)
                        sheet.ColumnHeaders(n(0), n(1)).Caption = If(f.ContainsKey("caption"), f("caption"), String.Empty)
                    Case "rowheader"
                        Dim n As Integer() = Numbers(args)
                        sheet.RowHeaders(n(0), n(1)).Caption = If(f.ContainsKey("caption"), f("caption"), String.Empty)
                    Case "corner"
                        Dim n As Integer() = Numbers(args)
                        sheet.CornerHeaders(n(0), n(1)).Caption = If(f.ContainsKey("caption"), f("caption"), String.Empty)
                    Case "row"
                        Dim row As Row = sheet.Rows(Numbers(args)(0))
                        If f.ContainsKey("caption") Then sheet.RowHeaders(0, row.Index).Caption = f("caption")
                        row.Hidden = Flag(f, "hidden", row.Hidden)
                        row.Enabled = Flag(f, "enabled", row.Enabled)
                        If f.ContainsKey("height") Then row.Height = Integer.Parse(f("height"), CultureInfo.InvariantCulture)
                    Case "cell"
                        Dim n As Integer() = Numbers(args)
                        Dim cell As Cell = sheet(n(0), n(1))
                        Dim editor As GridEditor = MakeEditor(f)
                        If editor IsNot Nothing Then cell.Editor = editor
                        cell.Enabled = Flag(f, "enabled", cell.Enabled)
                        If f.ContainsKey("value") Then cell.Value = TypedValue(f("value"))
                    Case "merge"
                        Dim n As Integer() = Numbers(args)
                        sheet.AddMerge(New Range(n(0), n(1), n(2), n(3)))
                    Case "headermerge"
                        Dim target As String = args.Substring(0, args.IndexOf(" "c)).ToLowerInvariant()
                        Dim n As Integer() = Numbers(args.Substring(args.IndexOf(" "c) + 1))
                        Dim headers As Headers = If(target = "row", sheet.RowHeaders, If(target = "corner", sheet.CornerHeaders, sheet.ColumnHeaders))
                        headers.Merge(New Range(n(0), n(1), n(2), n(3)))
                    Case Else
                        Throw New FormatException("unknown entry '" & kind & "'")
                End Select
            Catch ex As Exception
                Throw New FormatException(String.Format("SheetData line {0}: {1} ({2})", lineNo, rawLine, ex.Message), ex)
            End Try
        Next
    End Sub
End Class

''' <summary>Reads SheetData from its text form (what a .resx holds).</summary>
Public Class SheetDataConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then Return New SheetData(CStr(value))
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is SheetData Then Return value.ToString()
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
