' Writes a DataTable to a text file shaped by a template chosen from a collection loaded per
' system type. Load must run before Output, since it fills the template collection that Output
' reads. The public Output builds the target path under WorkDirectory, creates its folder and
' hands off to the private Output, which writes a header line from column captions and then one
' detail line per row. Each detail value comes from a row field or a row counter.
' ManufactureParameter can then transform it, and GlobalizeParameter rewrites number and date text
' in invariant culture.
Imports System.Collections.Generic
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.Common


Namespace Manager
      Public Class DefFileManager

        ''' <summary>
        ''' Filled by Load and Nothing until then, so Output needs Load to have been called first.
        ''' </summary>
        Private _filetemplateCollection As TemplateCollection
        ''' <summary>
        ''' Root folder for every generated file; the report-type subfolder from the template goes
        ''' beneath it.
        ''' </summary>
        Private _workDirectory As String

        Public Property WorkDirectory() As String
            Get
                Return _workDirectory
            End Get
            Set(ByVal value As String)
                _workDirectory = value
            End Set
        End Property

        Public Sub New()

        End Sub


        ''' <summary>
        ''' Replaces any previously loaded templates with the set for systemType.
        ''' </summary>
        Public Sub Load(ByVal systemType As SystemTypes)
            Dim clsTemplateManager As New Midarel.Manager.TemplateManager
            _filetemplateCollection = clsTemplateManager.Load(systemType)
        End Sub

      
        Public Sub Output(ByVal path As String, ByVal reportType As ReportType, ByVal sourceType As String, ByVal table As DataTable)
            ' The template is picked by sourceType; only the file name of path is kept and the
            ' caller's folder is discarded.
            Dim filetemplate As Midarel.Entity.TemplateEntity = _filetemplateCollection.GetTemplate(sourceType)
            ' E.g. path C:\in\report.csv with Extension ".dat" gives WorkDirectory\report.dat,
            ' since Extension is appended as it stands.
            Dim tempPath = String.Format("{0}\{1}{2}", _workDirectory, System.IO.Path.GetFileNameWithoutExtension(path), filetemplate.Extension)
            With filetemplate
                ' reportType doubles as an index into the template's Directory list; with
                ' reportType 1 and a non-empty Directory(1) the file goes to
                ' WorkDirectory\Directory(1)\report.dat, otherwise it stays directly in
                ' WorkDirectory.
                If .Directory.Count > reportType AndAlso Not String.IsNullOrEmpty(.Directory(reportType)) Then
                    tempPath = String.Format("{0}\{1}\{2}", _workDirectory, .Directory(reportType), System.IO.Path.GetFileName(tempPath))
                End If
            End With
            ' The writer below cannot create a missing folder, so the parent directory is created
            ' first.
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(tempPath)) Then
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(tempPath))
            End If
            Me.Output(tempPath, reportType, filetemplate, table)
        End Sub

        Private Sub Output(ByVal path As String, ByVal reportType As ReportType, ByVal filetemplate As Midarel.Entity.TemplateEntity, ByVal table As DataTable)
            Dim encoding As Text.Encoding = filetemplate.Encoding
            ' A UTF-8 template encoding is swapped for one that writes no byte-order mark; other
            ' encodings are used as given.
            If TypeOf encoding Is Text.UTF8Encoding Then
                encoding = New Text.UTF8Encoding(False)
            End If
            ' Items are sorted before the format lookups below; the target file is overwritten,
            ' not appended to.
            filetemplate.Items.Sort()
            Using wr As New System.IO.StreamWriter(path, False, encoding)
                ' Splitting the Header1 pattern on '{' yields one piece more than it has
                ' placeholders, e.g. "{0},{1}" gives 3 pieces. Each piece whose index is within
                ' the column count is replaced by that column's caption, the rest keep their split
                ' text, and the array then serves as the String.Format arguments.
                Dim values() As String = filetemplate.Items.GetFormatValue(FormatAreas.Header1, "-1").Split(New Char() {"{"c})
                For tempIndex As Integer = 0 To values.Length - 1
                    If tempIndex < table.Columns.Count Then
                        values(tempIndex) = table.Columns(tempIndex).Caption
                    End If
                Next
                Dim temp As String = String.Format(filetemplate.Items.GetFormatValue(FormatAreas.Header1, "-1"), values)
                ' "\t" here is the two characters backslash and t, because VB strings have no
                ' escapes, so the template marks line breaks with that pair and each one becomes
                ' CR LF.
                wr.Write(temp.Replace("\t", Chr(13) & Chr(10)))

                ' info is sized the same way from Detail1 and reused for every row, so a slot with
                ' no Detail2 entry keeps its text from the previous row or from the split.
                Dim info() As String = filetemplate.Items.GetFormatValue(FormatAreas.Detail1, "-1").Split(New Char() {"{"c})
                Dim record As DataRow
                For Line As Integer = 0 To table.Rows.Count - 1
                    record = table.Rows(Line)
                    For tempIndex As Integer = 0 To info.Length - 1
                        ' The Detail2 entry keyed by the slot index names the source field,
                        ' optionally followed by a comma and an operation, e.g. "Price,mul" reads
                        ' Price and then multiplies it by SubValue(0).
                        Dim format As Midarel.Entity.FormatEntity = filetemplate.Items.GetFormat(FormatAreas.Detail2, tempIndex.ToString)
                        If format Is Nothing Then Continue For
                        Dim fieldName As String = format.Value
                        Dim subValues() As String = Nothing
                        ' IndexOf > 0 requires the comma to follow at least one character; a
                        ' leading comma leaves the whole text as the field name.
                        If fieldName.IndexOf(",") > 0 Then
                            subValues = fieldName.Split(New Char() {","c})
                            fieldName = subValues(0)
                        End If
                        ' Any field name beginning with "sequence", in any case, yields the
                        ' 1-based row number instead of a column value, e.g. the third row gives
                        ' "3".
                        If fieldName.ToLower.StartsWith("sequence") Then
                            info(tempIndex) = (Line + 1).ToString
                        Else
                            info(tempIndex) = record.Item(fieldName).ToString().Trim()
                        End If

                        If Not subValues Is Nothing AndAlso subValues.Length > 1 Then
                            ' The operation runs first; for "format" its pattern SubValue(0) is
                            ' passed again, so the invariant-culture rewrite keeps the same
                            ' pattern.
                            Me.ManufactureParameter(subValues(1), info(tempIndex), format.SubValue)
                            If String.Equals(subValues(1).ToLower, "format") Then
                                GlobalizeParameter(format.Type, info(tempIndex), format.SubValue(0))
                            Else
                                GlobalizeParameter(format.Type, info(tempIndex))
                            End If
                        Else
                            GlobalizeParameter(format.Type, info(tempIndex))
                        End If

                    Next
                    temp = String.Format(filetemplate.Items.GetFormatValue(FormatAreas.Detail1, "-1"), info)
                    wr.Write(temp.Replace("\t", Chr(13) & Chr(10)))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Applies one named operation to value in place using the entry's SubValue list, and an
        ''' unknown key leaves value unchanged. Arithmetic parses both sides as Double in the
        ''' current culture, e.g. "add" with value "10" and SubValue(0) "2.5" gives "12.5".
        ''' </summary>
        Private Sub ManufactureParameter(ByVal key As String, ByRef value As String, ByVal subValue As List(Of String))
            Select Case key.ToLower
                Case "add"
                    value = Double.Parse(value) + Double.Parse(subValue(0))
                Case "sub"
                    value = Double.Parse(value) - Double.Parse(subValue(0))
                Case "mul"
                    value = Double.Parse(value) * Double.Parse(subValue(0))
                Case "div"
                    value = Double.Parse(value) / Double.Parse(subValue(0))
                ' Text that parses as a date is formatted with SubValue(0) as a date pattern;
                ' anything else goes into SubValue(0) as a composite format with value as {0}.
                Case "format"
                    Dim tempValue As String = value
                    Dim tempDateTime As New DateTime
                    If DateTime.TryParse(tempValue, tempDateTime) Then
                        value = DateTime.Parse(value).ToString(subValue(0))
                    Else
                        value = String.Format(subValue(0), value)
                    End If
                ' The value itself is converted to a position in SubValue, e.g. "2" picks
                ' SubValue(2); empty text is left as is.
                Case "select"
                    If Not String.IsNullOrEmpty(value) Then
                        value = subValue(value)
                    End If
                ' Truncates to SubValue(0) characters, e.g. "ABCDEFG" with 3 gives "ABC"; shorter
                ' text is unchanged.
                Case "length"
                    If value.Length > Integer.Parse(subValue(0)) Then
                        value = value.Substring(0, Integer.Parse(subValue(0)))
                    End If
                ' Replaces text that exactly matches SubValue(0) with SubValue(1).
                Case "nullable"
                    If String.Equals(value, subValue(0)) Then
                        value = subValue(1)
                    End If
            End Select
        End Sub


        Private Sub GlobalizeParameter(ByVal type As String, ByRef value As String)
            GlobalizeParameter(type, value, String.Empty)
        End Sub

        ''' <summary>
        ''' Text is parsed in the current culture and re-emitted in invariant culture, so on a
        ''' comma-decimal culture "1,5" of type double becomes "1.5". Text that fails to parse is
        ''' left untouched, as are types other than single, double and datetime. An empty format
        ''' uses the type's default ToString.
        ''' </summary>
        Private Sub GlobalizeParameter(ByVal type As String, ByRef value As String, ByVal format As String)
            Select Case type.ToLower
                Case "single"
                    Dim tempValue As String = value
                    Dim temp As Single = 0.0F
                    If Single.TryParse(tempValue, temp) Then
                        Dim tempSingle As Single = Single.Parse(value)
                        Dim tempProvider As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
                        If String.IsNullOrEmpty(format) Then
                            value = tempSingle.ToString(tempProvider)
                        Else
                            value = tempSingle.ToString(format, tempProvider)
                        End If
                    End If
                Case "double"
                    Dim tempValue As String = value
                    Dim temp As Double = 0.0R
                    If Double.TryParse(tempValue, temp) Then
                        Dim tempDouble As Double = Double.Parse(value)
                        Dim tempProvider As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
                        If String.IsNullOrEmpty(format) Then
                            value = tempDouble.ToString(tempProvider)
                        Else
                            value = tempDouble.ToString(format, tempProvider)
                        End If
                    End If
                Case "datetime"
                    Dim tempValue As String = value
                    Dim tempDateTime As New DateTime
                    If DateTime.TryParse(tempValue, tempDateTime) Then
                        Dim tempDT As DateTime = DateTime.Parse(value)
                        Dim tempProvider As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
                        If String.IsNullOrEmpty(format) Then
                            value = tempDT.ToString(tempProvider)
                        Else
                            value = tempDT.ToString(format, tempProvider)
                        End If
                    End If
            End Select
        End Sub

    End Class

End Namespace
