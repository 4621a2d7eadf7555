Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports Midarel.Entity

Namespace Entity

    ''' <summary>
    ''' A zip archive, protected by a password when one is given, opened for reading and adding
    ''' entries. Read selects one entry, whose bytes BaseStream then holds. Entries written or
    ''' folders added are saved into the archive (created when it does not exist) on Dispose.
    ''' Entry names use "/"; "\" and a leading "/" in a name are the same entry.
    ''' </summary>
    Public Class ZipStream
        Implements IDisposable

        Private ReadOnly _path As String
        Private ReadOnly _password As String
        Private _zip As ZipFile
        ''' <summary>Entries written since opening, by name (a folder has no data).</summary>
        Private ReadOnly _added As New Dictionary(Of String, AddedEntry)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _order As New List(Of String)()

        Private Class AddedEntry
            Public Data As Byte()
            Public Time As DateTime
        End Class

        Public Sub New(ByVal path As String)
            Me.New(path, Nothing)
        End Sub

        Public Sub New(ByVal path As String, ByVal password As String)
            _path = path
            _password = password
            If IO.File.Exists(path) Then
                _zip = New ZipFile(path)
                If Not String.IsNullOrEmpty(password) Then
                    _zip.Password = password
                End If
            End If
        End Sub

        ''' <summary>The bytes of the entry the last Read selected (position 0), or Nothing when it was not found.</summary>
        Public Property BaseStream As MemoryStream

        ''' <summary>Whether the archive holds the file or folder name.</summary>
        Public Function Exists(ByVal name As String) As Boolean
            Dim key As String = Normalize(name)
            If _added.ContainsKey(key) OrElse _added.ContainsKey(key & "/") Then
                Return True
            End If
            Return FindEntry(key) IsNot Nothing
        End Function

        ''' <summary>Selects the entry name: BaseStream holds its bytes. Returns its length (0 when not found).</summary>
        Public Function Read(ByVal name As String) As Integer
            Dim data As Byte() = ReadBytes(Normalize(name))
            If data Is Nothing Then
                BaseStream = Nothing
                Return 0
            End If
            BaseStream = New MemoryStream(data, 0, data.Length, False, True)
            Return data.Length
        End Function

        ''' <summary>Adds (or replaces) the entry name with the whole content of stream.</summary>
        Public Sub Write(ByVal stream As Stream, ByVal name As String)
            Write(stream, name, DateTime.Now)
        End Sub

        ''' <summary>Adds (or replaces) the entry of entry.FullName with its data and time.</summary>
        Public Sub Write(ByVal entry As ArchiveFileEntry)
            Write(entry.Stream, entry.FullName, entry.LastWriteTime)
        End Sub

        Private Sub Write(ByVal stream As Stream, ByVal name As String, ByVal time As DateTime)
            Dim data As Byte()
            Using buffer As New MemoryStream()
                If stream IsNot Nothing Then
                    If stream.CanSeek Then stream.Seek(0, SeekOrigin.Begin)
                    stream.CopyTo(buffer)
                End If
                data = buffer.ToArray()
            End Using
            Add(Normalize(name), data, time)
        End Sub

        ''' <summary>Adds every file and folder below directory, named by its path relative to directory.</summary>
        Public Sub AddFolder(ByVal directory As String)
            Dim root As String = IO.Path.GetFullPath(directory).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
            For Each folder As String In IO.Directory.GetDirectories(root, "*", SearchOption.AllDirectories)
                Add(Normalize(folder.Substring(root.Length)) & "/", Nothing, IO.Directory.GetLastWriteTime(folder))
            Next
            For Each file As String In IO.Directory.GetFiles(root, "*", SearchOption.AllDirectories)
                Add(Normalize(file.Substring(root.Length)), IO.File.ReadAllBytes(file), IO.File.GetLastWriteTime(file))
            Next
        End Sub

        ''' <summary>Writes the entry name to the file filePath (its folder is created).</summary>
        ''' <exception cref="FileNotFoundException">The archive has no such entry.</exception>
        Public Sub Extract(ByVal name As String, ByVal filePath As String)
            Dim data As Byte() = ReadBytes(Normalize(name))
            If data Is Nothing Then
                Throw New FileNotFoundException("The archive has no entry " & name, name)
            End If
            Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(filePath))
            IO.Directory.CreateDirectory(folder)
            IO.File.WriteAllBytes(filePath, data)
        End Sub

        Private Sub Add(ByVal key As String, ByVal data As Byte(), ByVal time As DateTime)
            If Not _added.ContainsKey(key) Then _order.Add(key)
            _added(key) = New AddedEntry With {.Data = data, .Time = time}
        End Sub

        Private Function FindEntry(ByVal key As String) As ZipEntry
            If _zip Is Nothing Then Return Nothing
            For Each entry As ZipEntry In _zip
                Dim entryName As String = Normalize(entry.Name)
                If String.Equals(entryName, key, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(entryName, key & "/", StringComparison.OrdinalIgnoreCase) Then
                    Return entry
                End If
            Next
            Return Nothing
        End Function

        Private Function ReadBytes(ByVal key As String) As Byte()
            Dim added As AddedEntry = Nothing
            If _added.TryGetValue(key, added) Then
                Return If(added.Data, New Byte() {})
            End If
            Dim entry As ZipEntry = FindEntry(key)
            If entry Is Nothing OrElse Not entry.IsFile Then Return Nothing
            Return ReadEntry(entry)
        End Function

        Private Function ReadEntry(ByVal entry As ZipEntry) As Byte()
            Using input As Stream = _zip.GetInputStream(entry)
                Using buffer As New MemoryStream()
                    input.CopyTo(buffer)
                    Return buffer.ToArray()
                End Using
            End Using
        End Function

        Private Shared Function Normalize(ByVal name As String) As String
            Return name.Replace("\"c, "/"c).TrimStart("/"c)
        End Function

        ''' <summary>Writes the archive anew: its old entries that were not replaced, then the added ones.</summary>
        Private Sub Save()
            Dim temporary As String = _path & ".tmp"
            Using output As New ZipOutputStream(IO.File.Create(temporary))
                If Not String.IsNullOrEmpty(_password) Then
                    output.Password = _password
                End If
                If _zip IsNot Nothing Then
                    For Each entry As ZipEntry In _zip
                        Dim key As String = Normalize(entry.Name)
                        If _added.ContainsKey(key) Then Continue For
                        PutEntry(output, key, If(entry.IsFile, ReadEntry(entry), Nothing), entry.DateTime)
                    Next
                End If
                For Each key As String In _order
                    PutEntry(output, key, _added(key).Data, _added(key).Time)
                Next
            End Using
            If _zip IsNot Nothing Then
                _zip.Close()
                _zip = Nothing
            End If
            If IO.File.Exists(_path) Then IO.File.Delete(_path)
            IO.File.Move(temporary, _path)
        End Sub

        Private Shared Sub PutEntry(ByVal output As ZipOutputStream, ByVal key As String, ByVal data As Byte(), ByVal time As DateTime)
            Dim entry As New ZipEntry(key)
            entry.DateTime = time
            If data IsNot Nothing Then
                entry.Size = data.Length
            End If
            output.PutNextEntry(entry)
            If data IsNot Nothing Then
                output.Write(data, 0, data.Length)
            End If
            output.CloseEntry()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                If _added.Count > 0 AndAlso _path IsNot Nothing Then
                    Save()
                End If
            Finally
                If _zip IsNot Nothing Then
                    _zip.Close()
                    _zip = Nothing
                End If
                _added.Clear()
                _order.Clear()
            End Try
        End Sub

    End Class

End Namespace
