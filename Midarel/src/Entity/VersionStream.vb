Imports System.Globalization
Imports System.IO
Imports Midarel.Entity

Namespace Entity

    ''' <summary>
    ''' version.txt: the versions of a device as "Key=Value" lines (Version, Release, UIVersion,
    ''' UIRelease, WebVersion, WebRelease, EMVersion, EMRelease, Language; dates as yyyy/MM/dd HH:mm:ss).
    ''' Empty versions and unset dates are not written; keys that are missing leave the server as it is.
    ''' </summary>
    Public Class VersionStream
        Inherits TextFileStream

        Private Const DateFormat As String = "yyyy/MM/dd HH:mm:ss"

        Public Sub New(ByVal path As String, ByVal template As String)
            MyBase.New(path, template)
        End Sub

        Public Sub New(ByVal stream As Stream, ByVal template As String)
            MyBase.New(stream, template)
        End Sub

        ''' <summary>Sets the versions the file holds on server; returns how many values it held.</summary>
        Public Function Read(ByVal server As ServerEntity) As Integer
            ' Counts only the lines whose key is one of the nine names below; a line without "="
            ' or with another key is skipped, so "Version=1.23" plus "Foo=x" gives 1.
            Dim count As Integer = 0
            For Each line As String In ReadLines()
                Dim index As Integer = line.IndexOf("="c)
                If index < 0 Then Continue For
                ' Only the first "=" splits the line, so any later "=" stays in the value, and
                ' spaces around key and value are trimmed.
                Dim value As String = line.Substring(index + 1).Trim()
                Select Case line.Substring(0, index).Trim()
                    Case "Version" : server.Version = value
                    ' A date in any other layout still counts and is set as DateTime.MinValue, so
                    ' it clears a release the server already had.
                    Case "Release" : server.Release = ParseDate(value)
                    Case "UIVersion" : server.UIVersion = value
                    Case "UIRelease" : server.UIRelease = ParseDate(value)
                    Case "WebVersion" : server.WebVersion = value
                    Case "WebRelease" : server.WebRelease = ParseDate(value)
                    Case "EMVersion" : server.EMVersion = value
                    Case "EMRelease" : server.EMRelease = ParseDate(value)
                    Case "Language" : server.Language = value
                    ' Continue For skips the count for unknown keys.
                    Case Else : Continue For
                End Select
                count += 1
            Next
            Return count
        End Function

        ''' <summary>
        ''' The keys are written in a fixed order; reading the file back returns the number of lines
        ''' this call wrote.
        ''' </summary>
        Public Sub Write(ByVal server As ServerEntity)
            Dim lines As New List(Of String)()
            AddText(lines, "Version", server.Version)
            AddDate(lines, "Release", server.Release)
            AddText(lines, "UIVersion", server.UIVersion)
            AddDate(lines, "UIRelease", server.UIRelease)
            AddText(lines, "WebVersion", server.WebVersion)
            AddDate(lines, "WebRelease", server.WebRelease)
            AddText(lines, "EMVersion", server.EMVersion)
            AddDate(lines, "EMRelease", server.EMRelease)
            AddText(lines, "Language", server.Language)
            ' WriteLines replaces the whole file, or writes into the stream at its position.
            WriteLines(lines)
        End Sub

        Private Shared Sub AddText(ByVal lines As List(Of String), ByVal key As String, ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then lines.Add(key & "=" & value)
        End Sub

        Private Shared Sub AddDate(ByVal lines As List(Of String), ByVal key As String, ByVal value As DateTime)
            ' DateTime.MinValue marks an unset date, the same value ParseDate returns on failure,
            ' so an unreadable release read in is never written back.
            If value <> DateTime.MinValue Then lines.Add(key & "=" & value.ToString(DateFormat, CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>
        ''' The match is exact: a value without the time part, or with one-digit fields, fails and
        ''' gives DateTime.MinValue.
        ''' </summary>
        Private Shared Function ParseDate(ByVal value As String) As DateTime
            Dim result As DateTime
            If DateTime.TryParseExact(value, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
                Return result
            End If
            Return DateTime.MinValue
        End Function

    End Class

End Namespace
