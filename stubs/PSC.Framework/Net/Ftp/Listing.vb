' Stand-in for PSC.Framework.Net.Ftp.Listing and ListEntry (outside framework): a directory listing parsed from LIST (Unix "ls -l" or DOS style) or NLST text.
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions

Namespace Net.Ftp

    ''' <summary>One entry of a listing.</summary>
    Public Class ListEntry

        Friend Sub New(name As String, path As String, type As EntryType, size As Long, timeStamp As String)
            Me.Name = name
            Me.Path = path
            Me.Type = type
            Me.Size = size
            Me.TimeStamp = timeStamp
        End Sub

        ''' <summary>The name as the server listed it.</summary>
        Public ReadOnly Property Name As String
        ''' <summary>The directory that was listed.</summary>
        Public ReadOnly Property Path As String
        Public ReadOnly Property Type As EntryType
        Public ReadOnly Property Size As Long
        ''' <summary>The date text of the line, with single spaces ("Jan 05 12:30", "Jan 05 2024", "01-05-24 12:30PM").</summary>
        Public ReadOnly Property TimeStamp As String

        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

    ''' <summary>The entries of one listing.</summary>
    Public Class Listing
        Inherits ReadOnlyCollection(Of ListEntry)

        Private Shared ReadOnly UnixLine As New Regex(
            "^(?<type>[-dlcbps])\S*\s+\d+\s+\S+\s+(?:\S+\s+)?(?<size>\d+)\s+(?<date>[A-Za-z]{3}\s+\d{1,2}\s+(?:\d{1,2}:\d{2}|\d{4}))\s(?<name>.+)$")
        Private Shared ReadOnly DosLine As New Regex(
            "^(?<date>\d{1,2}-\d{1,2}-\d{2,4})\s+(?<time>\d{1,2}:\d{2}\s*[AaPp][Mm])\s+(?:(?<dir><DIR>)|(?<size>\d+))\s+(?<name>.+)$")

        ''' <summary>Parses listText (one entry a line) of the directory path; full = long (LIST) lines, else bare names (NLST).</summary>
        Public Sub New(listText As String, path As String, full As Boolean)
            MyBase.New(Parse(listText, path, full))
        End Sub

        Friend Sub New(entries As IList(Of ListEntry))
            MyBase.New(entries)
        End Sub

        Private Shared Function Parse(listText As String, path As String, full As Boolean) As IList(Of ListEntry)
            Dim entries As New List(Of ListEntry)
            For Each line As String In If(listText, String.Empty).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim entry As ListEntry = If(full, ParseLine(line, path), New ListEntry(line, path, EntryType.Unknown, 0, String.Empty))
                If entry IsNot Nothing Then entries.Add(entry)
            Next
            Return entries
        End Function

        Private Shared Function ParseLine(line As String, path As String) As ListEntry
            Dim m As Match = UnixLine.Match(line)
            If m.Success Then
                Dim type As EntryType
                Select Case m.Groups("type").Value
                    Case "-" : type = EntryType.File
                    Case "d" : type = EntryType.Directory
                    Case "l" : type = EntryType.SymbolicLink
                    Case Else : type = EntryType.Unknown
                End Select
                Dim name As String = m.Groups("name").Value
                If type = EntryType.SymbolicLink AndAlso name.Contains(" -> ") Then name = name.Substring(0, name.IndexOf(" -> "))
                Return New ListEntry(name, path, type, Long.Parse(m.Groups("size").Value), Regex.Replace(m.Groups("date").Value, "\s+", " "))
            End If
            m = DosLine.Match(line)
            If m.Success Then
                Dim isDirectory As Boolean = m.Groups("dir").Success
                Return New ListEntry(m.Groups("name").Value, path, If(isDirectory, EntryType.Directory, EntryType.File),
                                     If(isDirectory, 0L, Long.Parse(m.Groups("size").Value)),
                                     m.Groups("date").Value & " " & m.Groups("time").Value.Replace(" ", String.Empty))
            End If
            ' Lines of no known form ("total 12", server notes) are not entries.
            Return Nothing
        End Function

    End Class

End Namespace
