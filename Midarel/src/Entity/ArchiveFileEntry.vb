Imports System.IO
Imports PSC.Framework.Net.Ftp

Namespace Entity

    ''' <summary>
    ''' One file of an archive job: its name inside the archive (FullName, the device path or the
    ''' path relative to the work directory), its size and time, and its data. The data of a local
    ''' file is read into memory the first time Stream is asked for.
    ''' </summary>
    Public Class ArchiveFileEntry

        Private _stream As Stream
        Private _localPath As String

        ''' <summary>An entry whose data is stream (read from its current position on).</summary>
        Public Sub New(ByVal fullName As String, ByVal stream As Stream)
            Me.FullName = fullName
            _stream = stream
            If stream IsNot Nothing AndAlso stream.CanSeek Then
                Length = stream.Length
            End If
            Dim file As FileStream = TryCast(stream, FileStream)
            LastWriteTime = If(file IsNot Nothing, IO.File.GetLastWriteTime(file.Name), DateTime.Now)
        End Sub

        ''' <summary>
        ''' An entry for the local file path, named by path without its first rootLength characters
        ''' (0: the whole path).
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal rootLength As Integer)
            Me.New(path.Substring(rootLength), path)
        End Sub

        Private Sub New(ByVal fullName As String, ByVal localPath As String)
            Me.FullName = fullName
            _localPath = localPath
            Dim info As New FileInfo(localPath)
            If info.Exists Then
                Length = info.Length
                LastWriteTime = info.LastWriteTime
            End If
        End Sub

        ''' <summary>The name inside the archive, as given.</summary>
        Public Property FullName As String

        ''' <summary>The last segment of FullName.</summary>
        Public ReadOnly Property Name As String
            Get
                Dim index As Integer = FullName.LastIndexOfAny(New Char() {"/"c, "\"c})
                Return FullName.Substring(index + 1)
            End Get
        End Property

        ''' <summary>FullName without its last segment, with the platform's separators ("" for a bare name).</summary>
        Public ReadOnly Property DirectoryName As String
            Get
                Dim index As Integer = FullName.LastIndexOfAny(New Char() {"/"c, "\"c})
                If index < 0 Then Return String.Empty
                Return FullName.Substring(0, index).Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Property Length As Long
        Public Property LastWriteTime As DateTime

        Public Property Stream As Stream
            Get
                If _stream Is Nothing AndAlso _localPath IsNot Nothing AndAlso IO.File.Exists(_localPath) Then
                    _stream = New MemoryStream(IO.File.ReadAllBytes(_localPath))
                End If
                Return _stream
            End Get
            Set(ByVal value As Stream)
                _stream = value
            End Set
        End Property

        Friend Shared Function FromLocalFile(ByVal fullName As String, ByVal localPath As String) As ArchiveFileEntry
            Return New ArchiveFileEntry(fullName, localPath)
        End Function

    End Class

    ''' <summary>The files of one archive job.</summary>
    Public Class ArchiveFileCollection
        Inherits List(Of ArchiveFileEntry)

        ''' <summary>
        ''' Adds every file below directory (all sub-folders), named by its path relative to
        ''' directory; level > 0 keeps that many of directory's own last folders in the names.
        ''' </summary>
        Public Sub AddAllFiles(ByVal directory As String, ByVal level As Integer)
            If Not IO.Directory.Exists(directory) Then Return
            Dim root As String = IO.Path.GetFullPath(directory).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
            For i As Integer = 1 To level
                root = IO.Path.GetDirectoryName(root)
            Next
            Dim files As String() = IO.Directory.GetFiles(directory, "*", SearchOption.AllDirectories)
            Array.Sort(files, StringComparer.Ordinal)
            For Each file As String In files
                Dim full As String = IO.Path.GetFullPath(file)
                Me.Add(New ArchiveFileEntry(full, root.Length + 1))
            Next
        End Sub

        ''' <summary>
        ''' Adds the files an FTP transfer fetched, named by their device path: the data is the
        ''' file's stream when it was fetched into memory, else its local copy. Files with neither
        ''' (deletions, failures) are left out.
        ''' </summary>
        Public Sub AddFtpFiles(ByVal files As FtpFile())
            If files Is Nothing Then Return
            For Each file As FtpFile In files
                If file Is Nothing Then Continue For
                If file.LocalStream IsNot Nothing Then
                    If file.LocalStream.CanSeek Then file.LocalStream.Seek(0, SeekOrigin.Begin)
                    Me.Add(New ArchiveFileEntry(file.RemoteFileName, file.LocalStream))
                ElseIf Not String.IsNullOrEmpty(file.LocalFileName) AndAlso IO.File.Exists(file.LocalFileName) Then
                    Me.Add(ArchiveFileEntry.FromLocalFile(file.RemoteFileName, file.LocalFileName))
                End If
            Next
        End Sub

    End Class

End Namespace
