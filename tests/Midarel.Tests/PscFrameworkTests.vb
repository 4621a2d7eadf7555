Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Xunit
Imports Midarel.Entity
Imports Midarel.IT.Connects
Imports PSC.Framework.Attribute
Imports PSC.Framework.Net
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.Serialization

''' <summary>
''' stubs/PSC.Framework through Midarel.IT's clients: FTP and Telnet against loopback peers on 127.0.0.1 that the
''' tests start, the script file through XmlFileSerializer, and the values of Midarel.IT's TruncateGroup.
''' </summary>
Public Class PscFrameworkTests

    ''' <summary>
    ''' The peer accepts exactly one session, so every call below shares the one control connection
    ''' the client opens, and each listing or transfer needs its own PASV because the peer stops its
    ''' data listener after every transfer.
    ''' </summary>
    <Fact>
    Public Sub FtpClientMakesPutsListsGetsAndDeletesAndReports550()
        Dim root As String = NewFolder()
        Dim work As String = NewFolder()
        Using peer As New FtpPeer(root)
            Dim ftp As IFtpClient = New FrameworkFtpClient()
            ' The peer binds port 0, so the address carries whichever port the system gave it.
            ftp.Server = "127.0.0.1:" & peer.Port
            ftp.Username = "ftp"
            ftp.Password = "ftp"
            ftp.Timeout = 10000
            ftp.FileType = FileType.Ascii
            ftp.Invoke(FtpCommand.Stat, "", False)
            ftp.ApplyExtension()
            ftp.Clear(500)
            Assert.True(ftp.Connected)

            Assert.Equal(257, ftp.Invoke(FtpCommand.CreateDirectory, "/data", False).Response.Code)
            Dim local As String = Path.Combine(work, "a.txt")
            File.WriteAllText(local, "settings")
            ' 'settings' is 8 ASCII characters, so 8 is both the count Put reports and the size
            ' the peer stores.
            Assert.Equal(8, ftp.Put(local, "/data/a.txt").Count)
            Using stream As New MemoryStream(Encoding.ASCII.GetBytes("trend"))
                ftp.Put(stream, "/data/b.log")
            End Using

            ' The '*.txt' pattern leaves b.log out, so Single holds only if the listing is
            ' filtered. The 8 comes from the size column of the peer's LIST line.
            Dim entry As ListEntry = ftp.List("*.txt", "/data", True).Single()
            Assert.Equal("a.txt", entry.Name)
            Assert.Equal(EntryType.File, entry.Type)
            Assert.Equal(8L, entry.Size)

            ' Files land under work\data, with the remote folder's own name kept below the local
            ' target, which is where b.log is read back from.
            Dim files As FtpFile() = ftp.Get("/data", "*", work, True, False)
            Assert.Equal(2, files.Length)
            Assert.Equal("trend", File.ReadAllText(Path.Combine(work, "data", "b.log")))
            ' With no local folder the download stays in memory: its bytes are read from
            ' LocalStream, and Status reads Complete.
            Dim memory As FtpFile = ftp.Get("/data", "*.log", False).Single()
            Assert.Equal(FtpFileStatus.Complete, memory.Status)
            Assert.Equal("trend", New StreamReader(memory.LocalStream).ReadToEnd())

            ' A missing folder reaches the callers as the server's 550 reply.
            Dim missing = Assert.Throws(Of ProtocolException)(Function() ftp.List("", "/none", True))
            Assert.StartsWith("550", missing.Message)
            ' Unlike List above, Invoke hands back the reply instead of throwing. The peer gives
            ' 550 to a CWD whose folder doesn't exist.
            Assert.Equal(550, ftp.Invoke(FtpCommand.ChangeDirectory, "/none", False).Response.Code)

            ' Only the two files go. List on /data then returns empty instead of raising the 550 a
            ' missing folder gives, so the folder itself remains.
            Assert.Equal(2, ftp.Delete("/data", "", True, True).Length)
            Assert.Empty(ftp.List("", "/data", True))
            ftp.Close()
            Assert.False(ftp.Connected)
        End Using
    End Sub

    <Fact>
    Public Sub TelnetRefusesOptionsLogsInWaitsForPromptsAndSeesTheClose()
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint for
        ' Login.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' The peer thread writes this and the test reads it after Login returns, by which time the
        ' peer has read the login line.
        Dim refused As Boolean = False
        Dim peer As New Thread(
            Sub()
                Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                    Dim euc As Encoding = Encoding.GetEncoding("euc-jp")
                    stream.Write({255, 253, 1}, 0, 3) ' IAC DO ECHO
                    Write(stream, "login: ", euc)
                    ' ReadLine maps each byte to the char with the same code, so the client's
                    ' reply IAC WONT ECHO (255, 252, 1) shows up as three chars ahead of the
                    ' username on the same line.
                    refused = ReadLine(stream).StartsWith(ChrW(255) & ChrW(252) & ChrW(1) & "admin")
                    Write(stream, "Password: ", euc)
                    ' A wrong password ends the thread and drops the connection before any shell
                    ' prompt.
                    If ReadLine(stream) <> "secret" Then Return
                    ' '$ ' is the prompt Login waits for. It carries no line end, so the client
                    ' has to match it in the middle of a line.
                    Write(stream, "welcome" & vbCrLf & "$ ", euc)
                    ReadLine(stream)
                    ' The Japanese text goes out in EUC-JP, the client's Charset, so the assertion
                    ' on it passes only if the client decodes with that encoding.
                    Write(stream, "VERSION 1.2.3 バージョン" & vbCrLf & "$ ", euc)
                    ' Reading the reboot line and leaving the Using closes the socket, and that
                    ' close is what the client has to notice.
                    ReadLine(stream) ' reboot: the controller drops the connection
                End Using
            End Sub)
        peer.Start()
        Try
            Dim telnet As IRemoteLoginClient = New FrameworkTelnetClient()
            telnet.ConnectTimeout = 5000
            telnet.ReceiveTimeout = 5000
            telnet.Charset = "euc-jp"
            telnet.Login("127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port, "admin", "secret", "$ ")
            Assert.True(refused)
            ' Chr(13) alone ends the command; the peer's ReadLine accepts a CR without an LF.
            telnet.Send("version" & Chr(13))
            Assert.Contains("VERSION 1.2.3 バージョン", telnet.WaitFor("$ "))
            telnet.Send("reboot" & Chr(13))
            ' The close arrives on the peer's schedule, so Connected is polled every 100 ms for at
            ' most 5 seconds.
            Dim watch As Stopwatch = Stopwatch.StartNew()
            While telnet.Connected AndAlso watch.ElapsedMilliseconds < 5000
                Thread.Sleep(100)
            End While
            Assert.False(telnet.Connected)
            ' Once the peer has closed, a read on the client's stream raises EndOfStreamException
            ' instead of returning data.
            Assert.Throws(Of EndOfStreamException)(Function() telnet.Stream.Read())
            telnet.Close()
        Finally
            ' Stopping the listener ends an AcceptTcpClient that is still waiting because Login
            ' never connected. Join then waits at most 5 seconds for the thread.
            listener.Stop()
            peer.Join(5000)
        End Try
    End Sub

    <Fact>
    Public Sub ScriptFileRoundTripsThroughXmlFileSerializer()
        Dim file As String = Path.Combine(NewFolder(), "Script.xml")
        ' The &quot; entities make Request read login ftp "pass word", with the quotes included.
        IO.File.WriteAllText(file,
            "<Command><Device SystemType=""brk_ocs_server"" ServerType=""Undefined""><Script Operation=""FullBackup"">" &
            "<Action Service=""FTP"" Request=""login ftp &quot;pass word&quot;"" Retry=""2"" Progress=""Connect"" />" &
            "<Action Service=""Internal"" Request=""ftp /data"" Identifier=""backup_manufacture"" IgnoreException=""true"" Block=""EndFile"" />" &
            "</Script></Device></Command>")
        Dim serializer As New XmlFileSerializer(Of Command)()
        Dim again As String = file & ".copy"
        ' Deserialize then Serialize writes a second file, and the asserts read only that copy, so
        ' every attribute has to survive being written back.
        serializer.Serialize(again, serializer.Deserialize(file))
        ' The file's ServerType is Undefined, yet the lookup with Standalone is expected to find
        ' this device.
        Dim actions As ActionCollection = serializer.Deserialize(again).GetDevice(SystemTypes.brk_ocs_server, ServerTypes.Standalone).ScriptCollection(OperationTypes.FullBackup).ActionCollection

        Assert.Equal(2, actions.Count)
        Assert.Equal(Service.FTP, actions(0).Service)
        ' SplitData splits at spaces except inside quotes and drops the quote marks, so login ftp
        ' "pass word" gives three items.
        Assert.Equal({"login", "ftp", "pass word"}, PSC.Framework.Util.StringUtils.SplitData(actions(0).Request))
        Assert.Equal(2, actions(0).Retry)
        Assert.Equal("Connect", actions(0).Progress)
        Assert.Equal("backup_manufacture", actions(1).Identifier)
        Assert.True(actions(1).IgnoreException)
        Assert.Equal(Block.EndFile, actions(1).Block)
    End Sub

    <Fact>
    Public Sub ValueAttributeGivesTheTruncateGroupKeys()
        ' Setting carries the value 'truncate_setting'. None carries no value, so its lookup gives
        ' Nothing.
        Assert.Equal("truncate_setting", ValueAttribute.GetValueAttribute(Midarel.IT.TruncateGroup.Setting))
        Assert.Null(ValueAttribute.GetValueAttribute(Midarel.IT.TruncateGroup.None))
    End Sub

#Region " Loopback peers "

    Private Shared Function NewFolder() As String
        ' A GUID in 'N' format (32 hex digits, no hyphens) keeps each call's folder apart. These
        ' tests never delete the folders.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "psc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Shared Sub Write(stream As Stream, text As String, encoding As Encoding)
        ' No line end is added; callers put vbCrLf into the text wherever the protocol needs one.
        Dim bytes As Byte() = encoding.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>One line as Latin-1 text; CR, LF and CRLF all end a line (empty lines are skipped).</summary>
    Private Shared Function ReadLine(stream As Stream) As String
        ' At end of stream the gathered text is returned as is, which may be an empty string.
        ' Otherwise a CR or LF closes only a non-empty line, so CRLF never yields an empty one.
        Dim line As New StringBuilder()
        Do
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Exit Do
            If b = 13 OrElse b = 10 Then
                If line.Length > 0 Then Exit Do
            Else
                line.Append(ChrW(b))
            End If
        Loop
        Return line.ToString()
    End Function

    ''' <summary>A small FTP server on 127.0.0.1 serving a folder, one session at a time, passive mode only.</summary>
    Private Class FtpPeer
        Implements IDisposable

        ''' <summary>
        ''' Port 0: the system picks the port, and Port reads it after Start.
        ''' </summary>
        Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly _root As String

        Public Sub New(root As String)
            _root = root
            _listener.Start()
            ' The thread is a background thread, so an unfinished session can't keep the test
            ' process alive.
            Dim thread As New Thread(AddressOf Serve) With {.IsBackground = True}
            thread.Start()
        End Sub

        Public ReadOnly Property Port As Integer
            Get
                Return CType(_listener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        Private Sub Serve()
            ' An I/O, socket or disposed-object error ends the session silently. This is also how
            ' the thread ends when Dispose stops _listener while Serve is still blocked in
            ' AcceptTcpClient.
            Try
                ' Only one client is accepted. When its session ends, Serve returns and later
                ' connections are never answered.
                Using client As TcpClient = _listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                    ' cwd is the session's remote folder, with '/' meaning _root. data is the
                    ' listener from the latest PASV and is Nothing until one arrives.
                    Dim cwd As String = "/"
                    Dim data As TcpListener = Nothing
                    Reply(stream, "220 ready")
                    Do
                        Dim line As String = ReadLine(stream)
                        Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                        ' The argument is everything after the first space, spaces included. A
                        ' command with no space gets an empty argument.
                        Dim arg As String = If(line.Contains(" "), line.Substring(line.IndexOf(" "c) + 1), "")
                        ' Absolute arguments are kept and relative ones are joined to cwd. With
                        ' cwd '/data', 'a.txt' gives '/data/a.txt'. With cwd '/', the trimmed root
                        ' is empty, so 'a.txt' gives '/a.txt'.
                        Dim target As String = If(arg.StartsWith("/"), arg, cwd.TrimEnd("/"c) & "/" & arg)
                        ' The leading slash is stripped so that Path.Combine joins target under
                        ' _root instead of treating it as a rooted path.
                        Dim local As String = Path.Combine(_root, target.TrimStart("/"c))
                        Select Case verb
                            Case "USER" : Reply(stream, "331 password")
                            Case "PASS" : Reply(stream, "230 logged in")
                            Case "TYPE", "OPTS" : Reply(stream, "200 ok")
                            Case "STAT" : Reply(stream, "211-status" & vbCrLf & " connected" & vbCrLf & "211 end")
                            Case "FEAT" : Reply(stream, "211-Features:" & vbCrLf & " UTF8" & vbCrLf & "211 End")
                            Case "PWD" : Reply(stream, "257 """ & cwd & """")
                            Case "CWD"
                                ' cwd changes only when the folder exists; otherwise cwd stays put
                                ' and the reply is 550.
                                If Directory.Exists(local) Then cwd = target : Reply(stream, "250 ok") Else Reply(stream, "550 Failed to change directory.")
                            Case "MKD"
                                Directory.CreateDirectory(local) : Reply(stream, "257 """ & target & """ created")
                            Case "RMD"
                                Directory.Delete(local) : Reply(stream, "250 removed")
                            Case "DELE"
                                If File.Exists(local) Then File.Delete(local) : Reply(stream, "250 deleted") Else Reply(stream, "550 no file")
                            Case "SIZE"
                                If File.Exists(local) Then Reply(stream, "213 " & New FileInfo(local).Length) Else Reply(stream, "550 no file")
                            Case "PASV"
                                data = New TcpListener(IPAddress.Loopback, 0)
                                data.Start()
                                Dim p As Integer = CType(data.LocalEndpoint, IPEndPoint).Port
                                ' The port goes out as two bytes, high then low. Port 50000 gives
                                ' 195 and 80, since 195 × 256 + 80 = 50000.
                                Reply(stream, String.Format("227 Entering Passive Mode (127,0,0,1,{0},{1}).", p \ 256, p Mod 256))
                            Case "LIST", "NLST", "RETR", "STOR"
                                ' A missing RETR file is refused before '150', so no data
                                ' connection is accepted for it.
                                If verb = "RETR" AndAlso Not File.Exists(local) Then
                                    Reply(stream, "550 Failed to open file.")
                                    Continue Do
                                End If
                                Reply(stream, "150 here it comes")
                                ' This blocks until the client connects to the port from the last
                                ' PASV, so every transfer needs a PASV before it.
                                Using connection As TcpClient = data.AcceptTcpClient(), channel As NetworkStream = connection.GetStream()
                                    Select Case verb
                                        Case "RETR"
                                            Using source As FileStream = File.OpenRead(local)
                                                source.CopyTo(channel)
                                            End Using
                                        Case "STOR"
                                            Using sink As FileStream = File.Create(local)
                                                channel.CopyTo(sink)
                                            End Using
                                        Case Else
                                            ' A listing always shows cwd and ignores its argument,
                                            ' so a client has to CWD into a folder before listing
                                            ' it.
                                            Dim folder As String = Path.Combine(_root, cwd.TrimStart("/"c))
                                            Dim text As New StringBuilder()
                                            For Each d As String In Directory.GetDirectories(folder)
                                                ' LIST puts a Unix-style permissions line in front
                                                ' of each name, while NLST sends bare names.
                                                ' Directories come first, then files, one per CRLF
                                                ' line.
                                                text.Append(If(verb = "LIST", "drwxr-xr-x    2 ftp      ftp          4096 Jan 05 12:30 ", "")).Append(Path.GetFileName(d)).Append(vbCrLf)
                                            Next
                                            For Each f As String In Directory.GetFiles(folder)
                                                ' {0,8} right-aligns the size in eight places, so
                                                ' a.txt's 8 bytes print as seven spaces and '8'.
                                                text.Append(If(verb = "LIST", String.Format("-rw-r--r--    1 ftp      ftp      {0,8} Jan 05  2024 ", New FileInfo(f).Length), "")).Append(Path.GetFileName(f)).Append(vbCrLf)
                                            Next
                                            Dim bytes As Byte() = Encoding.UTF8.GetBytes(text.ToString())
                                            channel.Write(bytes, 0, bytes.Length)
                                    End Select
                                End Using
                                ' '226' goes out only after the data connection has closed and the
                                ' listener has stopped.
                                data.Stop()
                                Reply(stream, "226 done")
                            Case "QUIT"
                                Reply(stream, "221 bye")
                                Exit Do
                            Case Else
                                Reply(stream, "502 not implemented")
                        End Select
                    Loop
                End Using
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            End Try
        End Sub

        ''' <summary>
        ''' Replies go out in UTF-8 with a CRLF added, so a multi-line reply carries only its inner
        ''' line breaks.
        ''' </summary>
        Private Shared Sub Reply(stream As Stream, text As String)
            Write(stream, text & vbCrLf, Encoding.UTF8)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _listener.Stop()
        End Sub

    End Class

#End Region

End Class
