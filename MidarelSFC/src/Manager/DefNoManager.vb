' Reads and writes DefNo text files in the layout set by the "DefNo" template from Templates. Read
' splits each data line by the template separator and maps field i to the property named by the
' Column format keyed "i". Write does the reverse: it fills the Detail template's {i} slots from
' the same Column formats and emits one Detail block per entity after a single Header. Both sides
' sort the template items before use and look up formats by column index, so a format's index must
' match its field position.
Imports PSC.Framework.Util
Imports Midarel.Entity
Imports Midarel.SFC.Entity

Namespace Manager

    ''' <summary>
    ''' DefNoファイルを読み書きするクラス
    ''' </summary>
    Public Class DefNoManager
        Inherits Midarel.Manager.AbstractTemplateManager

#Region "Constructor"
        Public Sub New()
        End Sub
#End Region

#Region "Method"
        Public Function Read(ByVal path As String) As DefNoCollection
            Dim collection As New DefNoCollection

            ' A missing file is not an error: it yields an empty collection, so callers can treat
            ' it as "no definitions yet".
            If Not IO.File.Exists(path) Then
                Return collection
            End If

            Dim result As DefNoCollection
            Using fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
                result = Me.Read(fs)
            End Using

            Return result
        End Function

        Public Function Read(ByVal stream As IO.Stream) As DefNoCollection
            Dim collection As New DefNoCollection

            If stream Is Nothing Then
                Return collection
            End If

            Dim sr As IO.StreamReader
            ' The template encoding, comment prefix and separator all come from the "DefNo"
            ' template, so the file layout can change without code changes.
            Dim template As TemplateEntity = Templates.GetTemplate("DefNo")
            template.Items.Sort()

            sr = New IO.StreamReader(stream, template.Encoding)
            While Not sr.EndOfStream
                Dim entity As DefNoEntity
                Dim values As String()
                Dim line As String = sr.ReadLine()

                If String.IsNullOrEmpty(line) Then
                    Continue While
                End If

                ' A line is dropped only when it begins with the comment prefix; text after a
                ' separator is never treated as a comment.
                If line.StartsWith(template.LineComment) Then
                    Continue While
                End If

                Dim formatEntity As FormatEntity
                ' Convert.ToChar requires the template Separator to be exactly one character,
                ' otherwise it throws.
                values = line.Split(Convert.ToChar(template.Separator))
                If values.Length <> 0 Then
                    entity = New DefNoEntity
                    For i As Integer = 0 To values.Length - 1
                        ' Field i is matched to the Column format with key i.ToString(); fields
                        ' without a format, including extra trailing fields, are ignored.
                        formatEntity = template.Items.GetFormat(FormatAreas.Column, i.ToString())
                        If formatEntity Is Nothing Then
                            Continue For
                        End If

                        ' The raw text is converted to the format's Type before it is assigned to
                        ' the property named by formatEntity.Value.
                        ReflectionUtils.SetPropertyValue(formatEntity.Value, entity, ConvertValue(values(i), formatEntity.Type))
                    Next
                    collection.Add(entity)
                End If
            End While

            Return collection
        End Function

        Public Sub Write(ByVal path As String, ByVal collection As DefNoCollection)
            Dim fileEncoding As System.Text.Encoding
            Dim template As TemplateEntity = Templates.GetTemplate("DefNo")
            template.Items.Sort()

            fileEncoding = template.Encoding
            ' A UTF-8 template encoding is replaced with UTF8Encoding(False), so the file is
            ' written without a byte order mark.
            If TypeOf template.Encoding Is System.Text.UTF8Encoding Then
                fileEncoding = New System.Text.UTF8Encoding(False)
            End If

            Dim lineFormat As String
            Dim values As String()
            Dim propertyItems As String()
            Dim formatEntity As FormatEntity
            Dim propertyName As String
            Dim value As Object
            Dim manufacture As String

            Using sw As New IO.StreamWriter(path, False, fileEncoding)
                sw.Write(template.GetTemplateValue(FormatAreas.Header))

                For Each entity As DefNoEntity In collection
                    lineFormat = template.GetTemplateValue(FormatAreas.Detail)
                    ' Splitting on "}" sizes the argument array from the placeholders. For
                    ' example, "{0},{1}" plus a line break gives three pieces: slots 0 and 1 are
                    ' overwritten with values, and the leftover piece is an unused extra argument
                    ' to String.Format.
                    values = lineFormat.Split("}"c)

                    For i As Integer = 0 To values.Length - 1
                        formatEntity = template.Items.GetFormat(FormatAreas.Column, i.ToString())
                        If formatEntity Is Nothing Then
                            Continue For
                        End If

                        ' Value has the form "Property" or "Property,Key". The first part names
                        ' the property that is read, and the optional second part with SubValue
                        ' selects how ManufactureValue reshapes the text.
                        propertyItems = formatEntity.Value.Split(","c)
                        propertyName = propertyItems(0)
                        value = ReflectionUtils.GetPropertyValue(propertyName, entity)
                        manufacture = String.Empty
                        ' A Nothing property value is written as an empty string, not as the text
                        ' "Nothing".
                        If value IsNot Nothing Then
                            manufacture = value.ToString()
                        End If
                        If propertyItems.Length > 1 Then
                            manufacture = ManufactureValue(propertyItems(1), manufacture, formatEntity.SubValue, False)
                        End If

                        values(i) = manufacture
                    Next

                    sw.Write(String.Format(lineFormat, values))
                Next
            End Using
        End Sub
#End Region

    End Class
End Namespace
