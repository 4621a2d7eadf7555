' Reads, merges and writes a flat key/value file in a JSON-like layout using the ManageMachineJson
' template. OutputMergeMachineJson reads a local and a server file and lets selected local values
' override the server ones. It writes the result to the template's FileName in the same directory,
' not to either input file.
Imports System.IO
Imports System.Collections.Generic
Imports Midarel.Entity
Imports Midarel.Manager


Namespace Manager
    Public Class JsonFileManager
        Inherits AbstractTemplateManager

        Public Sub OutputMergeMachineJson(ByVal directory As String, ByVal localFile As String, ByVal serverFile As String)
            Dim clocal = Me.ReadMachineJson(directory, localFile)
            Dim cserver = Me.ReadMachineJson(directory, serverFile)
            Me.WriteMachineJson(directory, MergeMachineJson(clocal, cserver))

        End Sub

        ''' <summary>
        ''' Only keys listed in the Detail2 SubValue (exact, case-sensitive match) that the server
        ''' already has are copied from local. The server dictionary is changed in place and
        ''' returned, and local keys missing from the server are dropped. An empty or missing server
        ''' returns local unchanged.
        ''' </summary>
        Public Function MergeMachineJson(ByVal local As Dictionary(Of String, String), ByVal server As Dictionary(Of String, String)) As Dictionary(Of String, String)
            If server Is Nothing OrElse server.Count = 0 Then Return local
            Dim template = Templates.GetTemplate("ManageMachineJson")
            Dim names = template.GetTemplate(FormatAreas.Detail2).SubValue
            For Each name As String In local.Keys
                If Not names.Exists(Function(x As String) name.Equals(x, StringComparison.Ordinal)) Then Continue For
                If Not server.ContainsKey(name) Then Continue For
                server.Item(name) = local.Item(name)
            Next
            Return server
        End Function

        Public Function ReadMachineJson(ByVal directory As String, ByVal fileName As String) As Dictionary(Of String, String)
            Dim template = Templates.GetTemplate("ManageMachineJson")
            Dim result As New Dictionary(Of String, String)
            ' A missing file yields an empty dictionary.
            If Not System.IO.File.Exists(System.IO.Path.Combine(directory, fileName)) Then Return result
            Using rd As New StreamReader(System.IO.Path.Combine(directory, fileName), template.Encoding)
                Dim temp As String = rd.ReadToEnd()
                ' All outer braces are trimmed and the text is split on one character of
                ' LineSeparator. Each piece is then split at its first Separator, so with "," and
                ' ":" the text {"a":"1"} gives key "a" and value "1" with their quotes kept.
                ' Pieces without a separator are skipped, and a repeated key makes Dictionary.Add
                ' throw.
                Dim json = temp.Trim().Trim(New Char() {"{"c, "}"c})
                Dim strs = json.Split(New Char() {CChar(template.LineSeparator)})
                For Each s In strs
                    Dim nameValue() As String = s.Trim(New Char() {vbLf, vbCr}).Split(New String() {template.Separator}, 2, StringSplitOptions.None)
                    If nameValue.Length <> 2 Then Continue For
                    result.Add(nameValue(0).Trim, nameValue(1).Trim)
                Next
            End Using
            Return result
        End Function

        Public Sub WriteMachineJson(ByVal directory As String, ByVal items As Dictionary(Of String, String))
            Dim template = Templates.GetTemplate("ManageMachineJson")
            Using wr As New StreamWriter(System.IO.Path.Combine(directory, template.FileName), False, template.Encoding)
                wr.Write(template.GetTemplateValue(FormatAreas.Header1))
                Dim detail1 As String = String.Empty
                For Each key As String In items.Keys
                    detail1 += String.Format(template.GetTemplateValue(FormatAreas.Detail1), key, items(key))
                Next
                ' Each pair goes through the Detail1 format with the key as {0} and the value as
                ' {1}; the trailing LineSeparator characters left by the last pair are trimmed
                ' before Footer1 is written.
                wr.Write(detail1.TrimEnd(New Char() {CChar(template.LineSeparator)}))
                wr.Write(template.GetTemplateValue(FormatAreas.Footer1))
            End Using
        End Sub


    End Class
End Namespace
