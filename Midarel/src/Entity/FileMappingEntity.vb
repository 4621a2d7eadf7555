Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' Which files of a device folder a job handles, and how (FileOperation). A file belongs to the
    ''' mapping when it lies directly in Path (a Path ending in "/*": in it or in any folder below
    ''' it) and its name equals Name or matches SearchPattern ("*"
    ''' or empty: every file; otherwise a regular expression, case-insensitive, or a * ? wildcard
    ''' where the text is no valid expression).
    ''' </summary>
    <XmlType("FileMapping")>
    Public Class FileMappingEntity

        ''' <summary>The device folder, e.g. "/data/setting" ("\" and "/" count alike).</summary>
        <XmlAttribute()>
        Public Property Path As String

        ''' <summary>A file name, or the folder (under the work directory) a file is placed in.</summary>
        <XmlAttribute()>
        Public Property Name As String

        <XmlAttribute()>
        Public Property SearchPattern As String

        <XmlAttribute()>
        Public Property FileOperation As FileOperation

        <XmlAttribute()>
        Public Property ReportType As ReportType

        ''' <summary>Whether the file fileName (folder name and file name) belongs to this mapping.</summary>
        Public Function IsMatch(ByVal fileName As String) As Boolean
            Dim full As String = NormalizePath(fileName)
            Dim index As Integer = full.LastIndexOf("/"c)
            Dim directory As String = If(index < 0, String.Empty, full.Substring(0, index))
            Dim file As String = full.Substring(index + 1)
            Dim folder As String = NormalizePath(Path)
            ' A Path ending in "/*" ("/data/trend/*") names the folder with everything under it.
            Dim below As Boolean = folder.EndsWith("/*") AndAlso (directory & "/").StartsWith(folder.TrimEnd("*"c), StringComparison.OrdinalIgnoreCase)
            If Not below AndAlso Not String.Equals(directory, folder, StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
            If Not String.IsNullOrEmpty(Name) AndAlso String.Equals(file, Name, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
            If String.IsNullOrEmpty(SearchPattern) OrElse SearchPattern = "*" Then
                Return True
            End If
            Try
                Return Regex.IsMatch(file, SearchPattern, RegexOptions.IgnoreCase)
            Catch ex As ArgumentException
                Return file.ToUpperInvariant() Like SearchPattern.ToUpperInvariant()
            End Try
        End Function

        ''' <summary>
        ''' "/" separators, one between two names (the steps join a listed folder "/a/" and a name
        ''' as "/a//name"), no separator at either end.
        ''' </summary>
        Friend Shared Function NormalizePath(ByVal value As String) As String
            If value Is Nothing Then Return String.Empty
            Return Regex.Replace(value.Replace("\"c, "/"c), "/{2,}", "/").Trim("/"c)
        End Function

    End Class

    ''' <summary>The file mappings of one job step (one identifier of the mapping file).</summary>
    Public Class FileMappingCollection
        Inherits List(Of FileMappingEntity)

        ''' <summary>The first mapping that fileName (folder and name, "/" or "\") belongs to, or Nothing.</summary>
        Public Function GetFileMapping(ByVal fileName As String) As FileMappingEntity
            Return Me.Find(Function(mapping) mapping.IsMatch(fileName))
        End Function

    End Class

End Namespace
