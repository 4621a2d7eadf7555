' Stand-in for PSC.Framework.Net.Ftp.FtpClient (outside framework): an FTP client over TCP (control connection and passive data connections).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports PSC.Framework.Net

Namespace Net.Ftp

    Public Class FtpClient

        Private Const DefaultPort As Integer = 21

        Private _control As TcpClient
        Private _stream As NetworkStream
        Private _encoding As Encoding = Encoding.UTF8

        ''' <summary>Host name or address of the server ("host:port" for a port other than 21).</summary>
        Public Property Server As String
        ''' <summary>Time limit of connecting and of each read, in milliseconds.</summary>
        Public Property Timeout As Integer = 30000
        Public Property Username As String
        Public Property Password As String
        ''' <summary>Transfer type, sent as TYPE A or TYPE I at login.</summary>
        Public Property FileType As FileType = FileType.Binary

        ''' <summary>Charset of the server's file names and replies.</summary>
        Public Property Charset As String
            Get
                Return _encoding.WebName
            End Get
            Set(value As String)
                _encoding = Encoding.GetEncoding(value)
            End Set
        End Property

        ''' <summary>True while the control connection is open.</summary>
        Public ReadOnly Property Connected As Boolean
            Get
                Return _control IsNot Nothing AndAlso _control.Connected
            End Get
        End Property

#Region " Commands "

        Public Function Invoke(command As FtpCommand) As Invoke
            Return Invoke(command, String.Empty, True)
        End Function

        Public Function Invoke(command As FtpCommand, modifier As String) As Invoke
            Return Invoke(command, modifier, True)
        End Function

        ''' <summary>
        ''' Sends one command; with throwException False a refusal (4xx/5xx) is returned in the
        ''' result instead of thrown.
        ''' </summary>
        Public Function Invoke(command As FtpCommand, modifier As String, throwException As Boolean) As Invoke
            EnsureConnected()
            Dim request As FtpRequest = FtpRequest.Create(command, modifier, _encoding)
            Dim response As Response
            If command = FtpCommand.DoList OrElse command = FtpCommand.ListDetails Then
                Using data As New MemoryStream()
                    response = Transfer(request.ToString(), data, Nothing)
                End Using
            Else
                response = SendCommand(request.ToString())
            End If
            If throwException Then Check(response)
            Return New Invoke(request.ToString(), response)
        End Function

        ''' <summary>Turns on the server's UTF-8 file names (OPTS UTF8 ON) when the charset is UTF-8 and the server offers it.</summary>
        Public Sub ApplyExtension()
            EnsureConnected()
            If _encoding.CodePage <> Encoding.UTF8.CodePage Then Return
            Dim features As Response = SendCommand("FEAT")
            If features.Code = 211 AndAlso Regex.IsMatch(features.Text, "^\s*UTF8\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase) Then
                SendCommand("OPTS UTF8 ON")
            End If
        End Sub

        ''' <summary>Reads and drops what the server still sends on the control connection.</summary>
        Public Sub Clear()
            Clear(Timeout)
        End Sub

        ''' <summary>Reads and drops what the server sends, until it is quiet or milliseconds have passed.</summary>
        Public Sub Clear(milliseconds As Integer)
            If Not Connected Then Return
            Dim socket As Socket = _control.Client
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Dim buffer(4095) As Byte
            Do While watch.ElapsedMilliseconds < milliseconds
                Dim wait As Long = Math.Min(100, milliseconds - watch.ElapsedMilliseconds)
                If Not socket.Poll(CInt(wait) * 1000, SelectMode.SelectRead) Then Exit Do
                If socket.Available = 0 Then Exit Do ' closed by the server
                _stream.Read(buffer, 0, Math.Min(buffer.Length, socket.Available))
            Loop
        End Sub

        Public Sub Close()
            If _control Is Nothing Then Return
            Try
                If Connected Then SendCommand("QUIT")
            Catch ex As IOException
            Catch ex As SocketException
            Finally
                _control.Close()
                _control = Nothing
                _stream = Nothing
            End Try
        End Sub

        ''' <summary>Changes the working directory (CWD).</summary>
        Public Sub SetDirectory(remoteDirectory As String)
            EnsureConnected()
            Check(SendCommand("CWD " & remoteDirectory))
        End Sub

#End Region

#Region " Listing "

        Public Function List(searchPattern As String, full As Boolean) As Listing
            Return List(searchPattern, String.Empty, full)
        End Function

        ''' <summary>
        ''' The entries of path (the working directory when empty) whose names match searchPattern
        ''' ("*" and "?" wildcards; empty = all); full = LIST, else NLST. A missing path throws
        ''' ProtocolException with the server's 550 reply.
        ''' </summary>
        Public Function List(searchPattern As String, path As String, full As Boolean) As Listing
            EnsureConnected()
            Dim previous As String = Nothing
            If Not String.IsNullOrEmpty(path) Then
                previous = GetWorkingDirectory()
                Check(SendCommand("CWD " & path))
            End If
            Dim text As String
            Try
                Using data As New MemoryStream()
                    Check(Transfer(If(full, "LIST", "NLST"), data, Nothing))
                    text = _encoding.GetString(data.ToArray())
                End Using
            Finally
                If previous IsNot Nothing Then SendCommand("CWD " & previous)
            End Try
            Dim pattern As Regex = ToRegex(searchPattern)
            Dim entries As New List(Of ListEntry)
            For Each entry As ListEntry In New Listing(text, path, full)
                If pattern.IsMatch(entry.Name) Then entries.Add(entry)
            Next
            Return New Listing(entries)
        End Function

#End Region

#Region " Download "

        Public Function [Get](remoteFileName As String, localFileName As String) As FtpFile
            Dim length As Long
            Try
                Using stream As New FileStream(localFileName, FileMode.Create, FileAccess.Write)
                    length = [Get](remoteFileName, stream).Length
                End Using
            Catch
                ' A refused download leaves no empty file behind.
                If File.Exists(localFileName) Then File.Delete(localFileName)
                Throw
            End Try
            Return New FtpFile(localFileName, remoteFileName, length, CInt(Math.Min(length, Integer.MaxValue)), FtpFileStatus.Complete)
        End Function

        ''' <summary>Downloads every file of remoteRoot that matches searchPattern into memory streams (positioned at 0).</summary>
        Public Function [Get](remoteRoot As String, searchPattern As String, subDirectories As Boolean) As FtpFile()
            Dim files As New List(Of FtpFile)
            For Each remoteFileName As String In FindFiles(remoteRoot, searchPattern, subDirectories)
                Dim stream As New MemoryStream()
                Dim file As FtpFile = [Get](remoteFileName, stream)
                stream.Position = 0
                files.Add(file)
            Next
            Return files.ToArray()
        End Function

        ''' <summary>
        ''' Downloads every file of remoteRoot that matches searchPattern into localRoot (with
        ''' subDirectories, under the remote folder path); synchronize skips files that exist
        ''' locally with the same size.
        ''' </summary>
        Public Function [Get](remoteRoot As String, searchPattern As String, localRoot As String, subDirectories As Boolean, synchronize As Boolean) As FtpFile()
            Dim files As New List(Of FtpFile)
            For Each entry As ListEntry In FindEntries(remoteRoot, searchPattern, subDirectories)
                Dim directory As String = localRoot
                If subDirectories Then
                    For Each part As String In entry.Path.Split({"/"c, "\"c}, StringSplitOptions.RemoveEmptyEntries)
                        directory = IO.Path.Combine(directory, part)
                    Next
                End If
                IO.Directory.CreateDirectory(directory)
                Dim localFileName As String = IO.Path.Combine(directory, entry.Name)
                If synchronize AndAlso File.Exists(localFileName) AndAlso New FileInfo(localFileName).Length = entry.Size Then
                    Continue For
                End If
                files.Add([Get](Combine(entry.Path, entry.Name), localFileName))
            Next
            Return files.ToArray()
        End Function

        ''' <summary>Downloads remoteFileName (RETR) into localStream.</summary>
        Public Function [Get](remoteFileName As String, localStream As Stream) As FtpFile
            EnsureConnected()
            Dim counter As New CountingStream(localStream)
            Check(Transfer("RETR " & remoteFileName, counter, Nothing))
            Return New FtpFile(localStream, remoteFileName, counter.Count, FtpFileStatus.Complete)
        End Function

#End Region

#Region " Upload "

        Public Function Put(localFileName As String, remoteFileName As String) As FtpFile
            Dim length As Long
            Using stream As New FileStream(localFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                length = Put(stream, remoteFileName).Length
            End Using
            Return New FtpFile(localFileName, remoteFileName, length, CInt(Math.Min(length, Integer.MaxValue)), FtpFileStatus.Complete)
        End Function

        ''' <summary>Uploads each file (from its local file, or its stream when it has no file name) under remoteRoot.</summary>
        Public Function Put(localFiles As FtpFile(), remoteRoot As String, subDirectories As Boolean) As FtpFile()
            Dim files As New List(Of FtpFile)
            For Each file As FtpFile In localFiles
                Dim remoteFileName As String = Combine(remoteRoot, file.RemoteFileName)
                If subDirectories Then MakeParentDirectories(remoteFileName)
                If String.IsNullOrEmpty(file.LocalFileName) AndAlso file.LocalStream IsNot Nothing Then
                    files.Add(Put(file.LocalStream, remoteFileName))
                Else
                    files.Add(Put(file.LocalFileName, remoteFileName))
                End If
            Next
            Return files.ToArray()
        End Function

        ''' <summary>
        ''' Uploads the files of localRoot that match searchPattern to remoteRoot (with
        ''' subDirectories, also those of its sub-folders, to the same relative places);
        ''' synchronize skips files the server holds with the same size.
        ''' </summary>
        Public Function Put(localRoot As String, searchPattern As String, remoteRoot As String, subDirectories As Boolean, synchronize As Boolean) As FtpFile()
            Dim files As New List(Of FtpFile)
            Dim root As String = IO.Path.GetFullPath(localRoot)
            Dim pattern As String = If(String.IsNullOrEmpty(searchPattern), "*", searchPattern)
            Dim options As SearchOption = If(subDirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
            For Each localFileName As String In IO.Directory.GetFiles(root, pattern, options)
                Dim relative As String = localFileName.Substring(root.Length).TrimStart(IO.Path.DirectorySeparatorChar).Replace(IO.Path.DirectorySeparatorChar, "/"c)
                Dim remoteFileName As String = Combine(remoteRoot, relative)
                If subDirectories Then MakeParentDirectories(remoteFileName)
                If synchronize AndAlso GetSize(remoteFileName) = New FileInfo(localFileName).Length Then Continue For
                files.Add(Put(localFileName, remoteFileName))
            Next
            Return files.ToArray()
        End Function

        ''' <summary>Uploads localStream (from its start when it can seek) to remoteFileName (STOR).</summary>
        Public Function Put(localStream As Stream, remoteFileName As String) As FtpFile
            EnsureConnected()
            If localStream.CanSeek Then localStream.Position = 0
            Dim counter As New CountingStream(localStream)
            Check(Transfer("STOR " & remoteFileName, Nothing, counter))
            Return New FtpFile(localStream, remoteFileName, counter.Count, FtpFileStatus.Complete)
        End Function

#End Region

#Region " Delete "

        Public Function Delete(searchPattern As String, subDirectories As Boolean, removeEmptyDirectories As Boolean) As FtpFile()
            Return Delete(String.Empty, searchPattern, subDirectories, removeEmptyDirectories)
        End Function

        ''' <summary>Deletes one file (DELE); Count is its size.</summary>
        Public Function Delete(remoteRoot As String, remoteFileName As String) As FtpFile
            EnsureConnected()
            Dim fullName As String = Combine(remoteRoot, remoteFileName)
            Dim size As Long = Math.Max(0, GetSize(fullName))
            Check(SendCommand("DELE " & fullName))
            Return New FtpFile(CType(Nothing, Stream), remoteFileName, size, FtpFileStatus.Deleted)
        End Function

        ''' <summary>
        ''' Deletes the files of remoteRoot that match searchPattern; with subDirectories also in
        ''' its sub-folders, which removeEmptyDirectories then removes (RMD) once emptied.
        ''' remoteRoot itself stays.
        ''' </summary>
        Public Function Delete(remoteRoot As String, searchPattern As String, subDirectories As Boolean, removeEmptyDirectories As Boolean) As FtpFile()
            EnsureConnected()
            Dim files As New List(Of FtpFile)
            For Each entry As ListEntry In List(String.Empty, remoteRoot, True)
                If entry.Name = "." OrElse entry.Name = ".." Then Continue For
                Dim fullName As String = Combine(remoteRoot, entry.Name)
                If entry.Type = EntryType.Directory Then
                    If Not subDirectories Then Continue For
                    files.AddRange(Delete(fullName, searchPattern, True, removeEmptyDirectories))
                    If removeEmptyDirectories AndAlso SendCommand("RMD " & fullName).Code = 250 Then
                        files.Add(New FtpFile(fullName, FtpFileStatus.DirectoryEmpty))
                    End If
                ElseIf ToRegex(searchPattern).IsMatch(entry.Name) Then
                    Check(SendCommand("DELE " & fullName))
                    files.Add(New FtpFile(CType(Nothing, Stream), fullName, entry.Size, FtpFileStatus.Deleted))
                End If
            Next
            Return files.ToArray()
        End Function

#End Region

#Region " Connection "

        ''' <summary>Connects and logs in when no control connection is open.</summary>
        Private Sub EnsureConnected()
            If Connected Then Return
            Close()
            Dim host As String = Server
            Dim port As Integer = DefaultPort
            Dim colon As Integer = If(Server, String.Empty).LastIndexOf(":"c)
            If colon > 0 AndAlso Server.IndexOf(":"c) = colon Then
                host = Server.Substring(0, colon)
                port = Integer.Parse(Server.Substring(colon + 1))
            End If
            _control = OpenConnection(host, port)
            _stream = _control.GetStream()
            Try
                Check(ReadResponse())
                Dim reply As Response = SendCommand("USER " & Username)
                If reply.Code = 331 OrElse reply.Code = 332 Then reply = SendCommand("PASS " & Password)
                Check(reply)
                Check(SendCommand(If(FileType = FileType.Ascii, "TYPE A", "TYPE I")))
            Catch
                _control.Close()
                _control = Nothing
                Throw
            End Try
        End Sub

        Private Function OpenConnection(host As String, port As Integer) As TcpClient
            Dim client As New TcpClient()
            Dim result As IAsyncResult = client.BeginConnect(host, port, Nothing, Nothing)
            If Not result.AsyncWaitHandle.WaitOne(Timeout) Then
                client.Close()
                Throw New TimeoutException(String.Format("No FTP connection to {0}:{1} within {2} ms.", host, port, Timeout))
            End If
            client.EndConnect(result)
            client.ReceiveTimeout = Timeout
            client.SendTimeout = Timeout
            Return client
        End Function

        Private Function SendCommand(line As String) As Response
            Dim bytes As Byte() = _encoding.GetBytes(line & vbCrLf)
            _stream.Write(bytes, 0, bytes.Length)
            Return ReadResponse()
        End Function

        ''' <summary>Reads one reply, with all the lines of a multi-line reply ("nnn-" ... "nnn ").</summary>
        Private Function ReadResponse() As Response
            Dim first As String = ReadLine()
            Dim text As New StringBuilder(first)
            If first.Length >= 4 AndAlso first(3) = "-"c Then
                Dim last As String = first.Substring(0, 3) & " "
                Dim line As String
                Do
                    line = ReadLine()
                    text.Append(vbCrLf).Append(line)
                Loop Until line.StartsWith(last)
            End If
            Return New Response(text.ToString())
        End Function

        Private Function ReadLine() As String
            Dim bytes As New MemoryStream()
            Do
                Dim value As Integer = _stream.ReadByte()
                If value < 0 Then Throw New ProtocolException("421 The server closed the connection.")
                If value = 10 Then Exit Do
                If value <> 13 Then bytes.WriteByte(CByte(value))
            Loop
            Return _encoding.GetString(bytes.ToArray())
        End Function

        ''' <summary>Throws the reply as a ProtocolException when it is a refusal (4xx, 5xx).</summary>
        Private Shared Sub Check(response As Response)
            If response.Code >= 400 OrElse response.Code < 100 Then Throw New ProtocolException(response.Text)
        End Sub

        ''' <summary>
        ''' Runs command over a passive data connection: what the server sends goes to download,
        ''' upload is sent to the server. Returns the final reply (or the refusal of the command).
        ''' </summary>
        Private Function Transfer(command As String, download As Stream, upload As Stream) As Response
            Dim pasv As Response = SendCommand("PASV")
            Check(pasv)
            Dim m As Match = Regex.Match(pasv.Text, "(\d+),(\d+),(\d+),(\d+),(\d+),(\d+)")
            If Not m.Success Then Throw New ProtocolException(pasv.Text)
            Dim port As Integer = Integer.Parse(m.Groups(5).Value) * 256 + Integer.Parse(m.Groups(6).Value)
            ' The data connection goes to the host of the control connection.
            Dim host As String = CType(_control.Client.RemoteEndPoint, System.Net.IPEndPoint).Address.ToString()
            Using data As TcpClient = OpenConnection(host, port)
                Dim reply As Response = SendCommand(command)
                If reply.Code >= 300 Then Return reply
                Using dataStream As NetworkStream = data.GetStream()
                    If upload IsNot Nothing Then
                        upload.CopyTo(dataStream)
                    Else
                        dataStream.CopyTo(download)
                    End If
                End Using
                data.Close()
                If reply.Code >= 200 Then Return reply
            End Using
            Return ReadResponse()
        End Function

#End Region

#Region " Helpers "

        Private Function GetWorkingDirectory() As String
            Dim reply As Response = SendCommand("PWD")
            Check(reply)
            Dim m As Match = Regex.Match(reply.Text, """((?:[^""]|"""")*)""")
            Return If(m.Success, m.Groups(1).Value.Replace("""""", """"), "/")
        End Function

        ''' <summary>The size of a remote file (SIZE), -1 when the server gives none.</summary>
        Private Function GetSize(remoteFileName As String) As Long
            Dim reply As Response = SendCommand("SIZE " & remoteFileName)
            Dim size As Long
            If reply.Code = 213 AndAlso Long.TryParse(reply.Text.Substring(3).Trim(), size) Then Return size
            Return -1
        End Function

        ''' <summary>Creates the folders above remoteFileName that do not exist yet.</summary>
        Private Sub MakeParentDirectories(remoteFileName As String)
            EnsureConnected()
            Dim parts As String() = remoteFileName.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim path As String = If(remoteFileName.StartsWith("/"), String.Empty, ".")
            For i As Integer = 0 To parts.Length - 2
                path &= "/" & parts(i)
                SendCommand("MKD " & path)
            Next
        End Sub

        ''' <summary>The files (as list entries) of remoteRoot matching searchPattern, with subDirectories also those below it.</summary>
        Private Function FindEntries(remoteRoot As String, searchPattern As String, subDirectories As Boolean) As List(Of ListEntry)
            Dim found As New List(Of ListEntry)
            Dim pattern As Regex = ToRegex(searchPattern)
            For Each entry As ListEntry In List(String.Empty, remoteRoot, True)
                If entry.Name = "." OrElse entry.Name = ".." Then Continue For
                If entry.Type = EntryType.Directory Then
                    If subDirectories Then found.AddRange(FindEntries(Combine(remoteRoot, entry.Name), searchPattern, True))
                ElseIf pattern.IsMatch(entry.Name) Then
                    found.Add(entry)
                End If
            Next
            Return found
        End Function

        Private Function FindFiles(remoteRoot As String, searchPattern As String, subDirectories As Boolean) As List(Of String)
            Return FindEntries(remoteRoot, searchPattern, subDirectories).ConvertAll(Function(entry) Combine(entry.Path, entry.Name))
        End Function

        Private Shared Function Combine(root As String, name As String) As String
            If String.IsNullOrEmpty(root) OrElse name.StartsWith("/") Then Return name
            Return root.TrimEnd("/"c) & "/" & name
        End Function

        ''' <summary>A wildcard pattern ("*", "?") as a whole-name, case-insensitive match; empty matches all.</summary>
        Private Shared Function ToRegex(searchPattern As String) As Regex
            If String.IsNullOrEmpty(searchPattern) Then Return New Regex(".*")
            Return New Regex("^" & Regex.Escape(searchPattern).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>Passes reads and writes on to a stream and counts the bytes.</summary>
        Private Class CountingStream
            Inherits Stream

            Private ReadOnly _inner As Stream

            Public Sub New(inner As Stream)
                _inner = inner
            End Sub

            Public Property Count As Long

            Public Overrides Function Read(buffer() As Byte, offset As Integer, length As Integer) As Integer
                Dim n As Integer = _inner.Read(buffer, offset, length)
                Count += n
                Return n
            End Function

            Public Overrides Sub Write(buffer() As Byte, offset As Integer, length As Integer)
                _inner.Write(buffer, offset, length)
                Count += length
            End Sub

            Public Overrides ReadOnly Property CanRead As Boolean
                Get
                    Return _inner.CanRead
                End Get
            End Property
            Public Overrides ReadOnly Property CanWrite As Boolean
                Get
                    Return _inner.CanWrite
                End Get
            End Property
            Public Overrides ReadOnly Property CanSeek As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property Length As Long
                Get
                    Throw New NotSupportedException()
                End Get
            End Property
            Public Overrides Property Position As Long
                Get
                    Throw New NotSupportedException()
                End Get
                Set(value As Long)
                    Throw New NotSupportedException()
                End Set
            End Property
            Public Overrides Sub Flush()
                _inner.Flush()
            End Sub
            Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
                Throw New NotSupportedException()
            End Function
            Public Overrides Sub SetLength(value As Long)
                Throw New NotSupportedException()
            End Sub
        End Class

#End Region

    End Class

End Namespace
