' Implements the IFtpClient contract over an SFTP session on port 22, turning FTP-style commands,
' listings, downloads, uploads and deletions into calls on one Dart.Ssh.Sftp instance kept for the
' object's lifetime. Each public operation that touches the server checks Connected first and,
' when the session is closed, runs Connect. Connect starts the socket connection on a background
' delegate, polls two fields that method sets, then authenticates, so Server, Timeout, Username
' and Password must be set before the first call. Listings are filtered locally by a regular
' expression, and the bulk Get and Delete overloads walk that filtered Listing, calling
' single-file methods per entry.
Imports PSC.Framework.Net
Imports PSC.Framework.Net.Ftp

Namespace Connects

Public Class DartSftpClient
    Implements IFtpClient

    ''' <summary>
    ''' Fixed SSH port; Connect writes it into the remote endpoint every time, so Server can only
    ''' change the host, never the port.
    ''' </summary>
    Private Const PortNo As Integer = 22

    ''' <summary>
    ''' Created once in the constructor and reused across reconnects; Connect opens this same
    ''' instance again after it returns to Closed.
    ''' </summary>
    Private ReadOnly _baseClient As Dart.Ssh.Sftp
    ''' <summary>
    ''' Set to True by ConnectForSFTP on the background thread when the socket connection succeeds;
    ''' Connect resets it to False before each attempt and then polls it.
    ''' </summary>
    Private _baseConnected As Boolean = False
    ''' <summary>
    ''' Holds the exception the background connect raised, if any; Connect clears it before each
    ''' attempt and rethrows it from its polling loop.
    ''' </summary>
    Private _baseConnectError As Exception = Nothing

    ''' <summary>
    ''' Matches ConnectForSFTP so Connect can run it asynchronously through BeginInvoke.
    ''' </summary>
    Private Delegate Sub ConnectForSFTPDelegate()

    ''' <summary>
    ''' S3リソースア接続する SFTP のオブジェクトを初期化します。
    ''' </summary>
    Public Sub New()
        _baseClient = New Dart.Ssh.Sftp
    End Sub

    ''' <summary>
    ''' 接続する IP アドレスを取得または設定します。
    ''' </summary>
    Public Property Server() As String Implements IFtpClient.Server
    ''' <summary>
    ''' 接続するタイムアウト時間を取得または設定します。
    ''' </summary>
    Public Property Timeout() As Integer Implements IFtpClient.Timeout
    ''' <summary>
    ''' 接続に使用するユーザ名を取得または設定します。
    ''' </summary>
    Public Property Username() As String Implements IFtpClient.Username
    ''' <summary>
    ''' 接続に使用するパスワードを取得または設定します。
    ''' </summary>
    Public Property Password() As String Implements IFtpClient.Password
    ''' <summary>(未実装)
    ''' 転送するファイルの形式を取得または設定します。
    ''' </summary>
    Public Property FileType() As Ftp.FileType Implements IFtpClient.FileType

    ''' <summary>
    ''' 通信時に使用する文字セットを取得または設定します。
    ''' </summary>
    Public Property Charset() As String Implements IFtpClient.Charset
        Get
            ' Reports the web name of the client's current encoding, such as "utf-8"; the same
            ' encoding is passed to FtpRequest.Create in Invoke.
            Return _baseClient.Encoding.WebName
        End Get
        Set(ByVal value As String)
            ' Encoding.GetEncoding throws for a name it does not recognise, in which case the
            ' previous encoding stays in place.
            _baseClient.Encoding = System.Text.Encoding.GetEncoding(value)
        End Set
    End Property

    ''' <summary>
    ''' 現在の接続状態を返します。
    ''' </summary>
    Public ReadOnly Property Connected() As Boolean Implements IFtpClient.Connected
        Get
            ' Any state other than Closed counts as connected, so public methods skip Connect for
            ' a session in any other state.
            Return _baseClient.State <> Dart.Ssh.ConnectionState.Closed
        End Get
    End Property

    ''' <summary>
    ''' FTP コマンドを実行します。
    ''' </summary>
    ''' <param name="command">実行する FTP コマンドの種類を設定します。</param>
    Public Function Invoke(ByVal command As FtpCommand) As Ftp.Invoke Implements IFtpClient.Invoke
        ' Delegates with an empty modifier, for commands that take no argument.
        Return Invoke(command, "")
    End Function

    ''' <summary>
    ''' FTP コマンドを実行します。
    ''' </summary>
    ''' <param name="command">実行する FTP コマンドの種類を設定します。</param>
    ''' <param name="modifier">実行する FTP コマンドに指定する引数などの値を設定します。</param>
    Public Function Invoke(ByVal command As FtpCommand, ByVal modifier As String) As Ftp.Invoke Implements IFtpClient.Invoke
        ' Errors are thrown by default.
        Return Invoke(command, modifier, True)
    End Function

    ''' <summary>
    ''' FTP コマンドを実行します。
    ''' </summary>
    ''' <param name="command">実行する FTP コマンドの種類を設定します。</param>
    ''' <param name="modifier">実行する FTP コマンドに指定する引数などの値を設定します。</param>
    ''' <param name="throwExeption">FTP コマンドの実行中にエラーが発生した場合に、例外を発生します。</param>
    Public Function Invoke(ByVal command As FtpCommand, ByVal modifier As String, ByVal throwExeption As Boolean) As Ftp.Invoke Implements IFtpClient.Invoke

        ' Built before the Try, so a failure in FtpRequest.Create propagates even when
        ' throwExeption is False; its text is what the returned Invoke carries.
        Dim request As FtpRequest =
            FtpRequest.Create(command, modifier, _baseClient.Encoding)

        Try

            ' Connects only for commands whose request needs authentication; other commands run
            ' against whatever session state exists.
            If Me.Connected = False AndAlso request.RequireAuthentication = True Then
                Me.Connect()
            End If

            Select Case command

                Case FtpCommand.ChangeDirectory

                    _baseClient.ChangeWorkingDirectory(modifier)

                Case FtpCommand.Delete

                    _baseClient.Remove(modifier)

                Case FtpCommand.DoList

                    ' DoList is served by List instead; with throwExeption False this exception is
                    ' swallowed and an Invoke with an empty response comes back.
                    Throw New NotImplementedException("List メソッドを使用してください。")

                Case FtpCommand.DoMakeDirectory

                    Dim directoryDictionary As Integer

                    ' The directory is created only when listing the modifier path yields zero
                    ' entries; otherwise nothing is created and the call returns normally.
                    If _baseClient.List(modifier).Count = 0 Then

                        ' The new directory takes its permissions from the current working
                        ' directory.
                        Dim attribute As Dart.Ssh.SftpFileAttributes = _baseClient.GetAttributes(_baseClient.WorkingDirectory, False)
                        ' Keeps the low nine POSIX permission bits and drops the file-type bits
                        ' above them, e.g. &H41ED becomes &H1ED (rwxr-xr-x).
                        directoryDictionary = Convert.ToInt32(attribute.Permissions) And &H1FFI

                        _baseClient.CreateDirectory(modifier, directoryDictionary)

                    End If

                Case FtpCommand.RemoveDirectory

                    _baseClient.RemoveDirectory(modifier)

                Case Else

                    ' Commands without a case fail with the request text as the message.
                    Throw New NotImplementedException(request.ToString())

            End Select

        Catch ex As Exception

            ' With throwExeption False every failure, including a failed connect, is swallowed and
            ' the caller receives the same kind of Invoke as on success.
            If throwExeption = True Then
                Throw
            End If

        End Try

        ' The response text is always empty; only the request string carries information back.
        Return New Ftp.Invoke(request.ToString(), New Response(""))

    End Function

    ''' <summary>
    ''' 設定された IP アドレスに接続します。
    ''' </summary>
    Private Sub Connect()

        ' Clears any proxy and points the endpoint at Server on port 22 before the state check.
        _baseClient.Connection.Proxy = Nothing
        _baseClient.Connection.RemoteEndPoint.HostNameOrAddress = Me.Server
        _baseClient.Connection.RemoteEndPoint.Port = DartSftpClient.PortNo

        ' The socket connection is opened only from Closed; in any other state the method goes
        ' straight to Authenticate.
        If _baseClient.State = Dart.Ssh.ConnectionState.Closed Then

            ' Both shared fields are reset so a result left from an earlier attempt is not read as
            ' this one's.
            _baseConnected = False
            _baseConnectError = Nothing

            Dim connectSSHMethod As ConnectForSFTPDelegate = New ConnectForSFTPDelegate(AddressOf ConnectForSFTP)
            ' ConnectForSFTP runs on a thread-pool thread and no EndInvoke is called, so its
            ' outcome reaches this thread only through the two fields.
            connectSSHMethod.BeginInvoke(Nothing, Nothing)

            Dim stwatch As New System.Diagnostics.Stopwatch()
            stwatch.Start()

            ' Waits up to 1.2 times Timeout in milliseconds, giving the background
            ' Connect(Timeout) its own timeout plus a margin; e.g. Timeout 10000 allows 12000 ms,
            ' checked about once a second.
            While Me.Timeout * 1.2 > stwatch.ElapsedMilliseconds

                '  true の場合、処理を抜ける
                If _baseConnected = True Then
                    Exit While
                End If

                '  SSH の接続でエラーが発生した場合
                If Not _baseConnectError Is Nothing Then
                    ' Rethrows the background exception on the calling thread, so callers see the
                    ' real connect failure rather than a timeout.
                    Throw _baseConnectError
                End If

                ' Polling granularity: a connect that finishes early is noticed up to one second
                ' later, and the total wait can overrun by as much.
                System.Threading.Thread.Sleep(1000)

            End While

            '  false の場合、Close しタイムアウト例外
            If _baseConnected = False Then
                ' Aborts the still-pending connection before reporting the timeout.
                _baseClient.Abort()
                Throw New System.TimeoutException("一定時間内に SFTP で接続出来ませんでした。")
            End If

        End If

        ' Runs on every Connect call, including when the state was already something other than
        ' Closed.
        _baseClient.Authenticate(Me.Username, Me.Password)

    End Sub

    ''' <summary>
    ''' SSHを使用して接続します。
    ''' </summary>
    Private Sub ConnectForSFTP()

        Try
            ' Uses the same Timeout that Connect scales by 1.2 for its own wait.
            _baseClient.Connect(Me.Timeout)
            _baseConnected = True
        Catch ex As Exception
            ' Stored rather than thrown, because an exception on this background thread would
            ' never reach the caller.
            _baseConnectError = ex
        End Try

    End Sub

    ''' <summary>抽象メソッド : （未実装） <br/><br/>
    ''' FTP クライアントの特殊設定を反映します。</summary>
    Public Sub ApplyExtension() Implements IFtpClient.ApplyExtension
    End Sub

    ''' <summary>抽象メソッド : （未実装） <br/><br/>
    ''' データの受信が完了するまでストリームを読み込みます。</summary>
    Public Sub Clear() Implements IFtpClient.Clear
    End Sub

    ''' <summary>抽象メソッド : （未実装） <br/><br/>
    ''' データの受信が完了するまでストリームを読み込みます。</summary>
    Public Sub Clear(ByVal milliseconds As Integer) Implements IFtpClient.Clear
    End Sub

    ''' <summary>
    ''' 現在のセッションを終了します。
    ''' </summary>
    Public Sub Close() Implements IFtpClient.Close
        ' Does nothing when already Closed, so repeated calls have no further effect.
        If Me.Connected Then
            _baseClient.Close()
        End If
    End Sub

    ''' <summary>
    ''' FTP クライアントの作業ディレクトリを設定します。
    ''' </summary>
    ''' <param name="remoteDirectory">作業ディレクトリ</param>
    Public Sub SetDirectory(ByVal remoteDirectory As String) Implements IFtpClient.SetDirectory
        If Not Me.Connected Then
            Me.Connect()
        End If
        ' Later relative paths in List, Get and Delete resolve against the directory set here.
        _baseClient.ChangeWorkingDirectory(remoteDirectory)
    End Sub

    ''' <summary>
    ''' 現在のフォルダの情報を取得します。
    ''' </summary>
    ''' <param name="searchPattern">取得するファイルやフォルダを検索する文字列を設定します。</param>
    ''' <param name="full">詳細な情報を取得するかどうかを設定します。</param>
    Public Function List(ByVal searchPattern As String, ByVal full As Boolean) As Ftp.Listing Implements IFtpClient.List
        ' Delegates with an empty path.
        Return Me.List(searchPattern, "", full)
    End Function

    ''' <summary>
    ''' 現在のフォルダの情報を取得します。
    ''' </summary>
    ''' <param name="searchPattern">取得するファイルやフォルダを検索する文字列を設定します。</param>
    ''' <param name="path">取得するフォルダの場所を設定します。</param>
    ''' <param name="full">詳細な情報を取得するかどうかを設定します。</param>
    Public Function List(ByVal searchPattern As String, ByVal path As String, ByVal full As Boolean) As Ftp.Listing Implements IFtpClient.List
        '  リモートへの接続が閉じられている場合 開く
        If Not Me.Connected Then
            ' Connects lazily, since the listing below needs an open session.
            Me.Connect()
        End If

        '  検索するファイル指定を修正する
        If searchPattern.Equals("*", System.StringComparison.OrdinalIgnoreCase) OrElse searchPattern.Equals("**", System.StringComparison.OrdinalIgnoreCase) Then
            ' An empty regular expression matches every name, so "*" and "**" select all entries;
            ' a pattern not starting with "*" is used as a regular expression as given, so "abc"
            ' matches any name containing abc.
            searchPattern = String.Empty
        ElseIf searchPattern.StartsWith("*", System.StringComparison.OrdinalIgnoreCase) Then
            ' A wildcard such as "*.xml" matches the end of the name: "\.xml$".
            searchPattern = System.Text.RegularExpressions.Regex.Escape(searchPattern.Substring(1)).Replace("\*", ".*").Replace("\?", ".") & "$"
        End If

        '  SearchPattern で正規表現を作成します。
        Dim pattern As New System.Text.RegularExpressions.Regex(searchPattern, _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

        '  検索されたファイル情報を作成します。
        Dim listText As New System.Text.StringBuilder

        ' Matching is done on FileName only, and each match keeps its full LongEntry line, one per
        ' line, for Ftp.Listing to parse.
        For Each entry As Dart.Ssh.ListEntry In _baseClient.List(path)
            '  パターンと一致する場合、属性を収集します。
            If pattern.IsMatch(entry.FileName) = True Then
                listText.AppendLine(entry.LongEntry)
            End If
        Next

        ' With no matches the listing text is empty.
        Return _
            New Ftp.Listing(listText.ToString, path, full)

    End Function

    ''' <summary>
    ''' サーバーからローカル コンピュータにファイルをコピーします。
    ''' </summary>
    ''' <param name="remoteFileName">ダウンロードするファイルのフルパスを含む名前を設定します。</param>
    ''' <param name="localFileName">ダウンロード後に書き込まれるローカル コンピュータ上のファイルのフルパスを含む名前を設定します。</param>
    Public Function [Get](ByVal remoteFileName As String, ByVal localFileName As String) As Ftp.FtpFile Implements IFtpClient.Get
        ' A blank remote name is rejected before any connection is made.
        If String.IsNullOrEmpty(remoteFileName.Trim) = True Then
            Throw New ArgumentException("要求された引数に無効な文字が含まれているか、引数が空か、または空白スペースのみが含まれています。", "remoteFileName")
        End If
        If String.IsNullOrEmpty(localFileName.Trim) = True Then
            ' Without a local name the file is saved under the remote file's name relative to the
            ' process's current directory, e.g. "/in/a.txt" becomes "a.txt".
            localFileName = System.IO.Path.GetFileName(remoteFileName)
        End If

        Dim file As Ftp.FtpFile = Nothing

        ' FileMode.Create creates the file or truncates an existing one before the download
        ' starts.
        Using stream As New System.IO.FileStream(localFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            file = Me.Get(remoteFileName, stream)
            ' Rebuilt with the local path, the byte count now in the file and the count from the
            ' stream-based Get, marked Success; reached only when that Get returned without
            ' throwing.
            file = _
                New Ftp.FtpFile(localFileName, remoteFileName, stream.Length, file.Count, Ftp.FtpFileStatus.Success)
        End Using

        Return file
    End Function

    ''' <summary>
    ''' サーバーからローカル コンピュータにファイルをコピーします。
    ''' </summary>
    ''' <param name="remoteRoot">ダウンロードするファイルのあるフォルダを設定します。</param>
    ''' <param name="searchPattern">ダウンロードするファイルを指定する検索条件を設定します。</param>
    ''' <param name="subDirectories">サブディレクトリ内のファイルを含めるかどうかを設定します。</param>
    Public Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean) As Ftp.FtpFile() Implements IFtpClient.Get
        ' Forward slashes with one trailing slash, e.g. "in\data" becomes "in/data/"; an empty
        ' root stays empty.
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot = remoteRoot & "/"
        End If

        Dim files As List(Of Ftp.FtpFile) = New List(Of FtpFile)
        Dim entry As ListEntry
        Dim stream As System.IO.MemoryStream
        Dim remoteFileName As String

        ' Only File entries are fetched, each into a new MemoryStream instead of a local file.
        For Each entry In Me.List(searchPattern, remoteRoot, True)
            If entry.Type = EntryType.File Then
                stream = New System.IO.MemoryStream()
                ' Path plus the name with Path removed, so a bare name and an already prefixed one
                ' give the same result: Path "/in/" with Name "a.txt" or "/in/a.txt" gives
                ' "/in/a.txt".
                remoteFileName = entry.Path & If(String.IsNullOrEmpty(entry.Path), entry.Name, entry.Name.Replace(entry.Path, String.Empty))
                files.Add(Me.Get(remoteFileName, stream))
            End If
        Next

        Return files.ToArray

    End Function

    ''' <summary>
    ''' サーバーからローカル コンピュータにファイルをコピーします。
    ''' </summary>
    ''' <param name="remoteRoot">ダウンロードするファイルのあるフォルダを設定します。</param>
    ''' <param name="searchPattern">ダウンロードするファイルを指定する検索条件を設定します。</param>
    ''' <param name="localRoot">ダウンロードされたファイルを書き込むフォルダのパスを設定します。</param>
    ''' <param name="subDirectories">サブディレクトリ内のファイルを含めるかどうかを設定します。</param>
    ''' <param name="synchronize">ローカルのファイルとサーバーのファイルの同期をとるかどうかを設定します。</param>
    Public Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal localRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As Ftp.FtpFile() Implements IFtpClient.Get
        ' Remote root gets forward slashes and a trailing slash; local root below gets backslashes
        ' and a trailing backslash, e.g. "C:/dl" becomes "C:\dl\".
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot = remoteRoot & "/"
        End If

        localRoot = localRoot.Replace("/"c, "\"c)
        If localRoot.Length > 0 AndAlso localRoot.EndsWith("\") = False Then
            localRoot = localRoot & "\"
        End If

        Dim files As List(Of Ftp.FtpFile) = New List(Of Ftp.FtpFile)
        Dim entry As Ftp.ListEntry
        Dim directory As String
        Dim localFileName As String
        Dim remoteFileName As String
        Dim info As System.IO.FileInfo

        For Each entry In Me.List(searchPattern, remoteRoot, True)

            ' Only files are copied; local folders appear only when created for files inside them.
            If entry.Type = Ftp.EntryType.File Then

                ' Resolves localRoot against the current directory, so a relative root is fixed at
                ' this point.
                directory = System.IO.Path.GetFullPath(localRoot)

                ' The entry's remote path is mirrored under the local root, e.g. root "C:\dl\" and
                ' Path "/in/sub" give "C:\dl\in\sub\"; without subDirectories every file lands
                ' directly in the root.
                If subDirectories = True Then

                    If entry.Path.Length > 0 AndAlso entry.Path.StartsWith("/") = True Then
                        directory = directory & entry.Path.Substring(1).Replace("/"c, "\"c)
                    Else
                        directory = directory & entry.Path.Replace("/"c, "\"c)
                    End If

                    If entry.Path.Length > 0 AndAlso entry.Path.EndsWith("/") = False Then
                        directory = directory & "\"
                    End If

                    ' Skips entries whose remote path, such as one containing "..", would resolve
                    ' outside localRoot.
                    If IsInsideDirectory(localRoot, directory) = False Then
                        Continue For
                    End If

                    ' CreateDirectory also creates any missing parent folders before the file is
                    ' written.
                    If System.IO.Directory.Exists(directory) = False Then
                        System.IO.Directory.CreateDirectory(directory)
                    End If

                End If

                ' Appends the bare file name, derived the same way as the remote path below.
                localFileName = directory & If(String.IsNullOrEmpty(entry.Path), entry.Name, entry.Name.Replace(entry.Path, String.Empty))

                ' A second containment check covers file names that would themselves leave the
                ' folder.
                If IsInsideDirectory(localRoot, localFileName) = False Then
                    Continue For
                End If

                '  同期指定されており、同じファイルが存在する場合、処理をスキップする
                If synchronize = True AndAlso System.IO.File.Exists(localFileName) = True Then

                    ' Synchronization compares byte length only: a local file the same size as the
                    ' listed Size is treated as current and skipped, whatever its content.
                    info = New System.IO.FileInfo(localFileName)

                    If info.Length = entry.Size Then
                        Continue For
                    End If

                End If

                remoteFileName = entry.Path & If(String.IsNullOrEmpty(entry.Path), entry.Name, entry.Name.Replace(entry.Path, String.Empty))
                ' Downloads one file at a time through the file-name Get, which overwrites the
                ' local file; a failure throws out of the loop.
                files.Add(Me.Get(remoteFileName, localFileName))

            End If

        Next

        ' Skipped and synchronized entries are absent, so the result can be shorter than the
        ' listing.
        Return files.ToArray

    End Function

    ''' <summary>
    ''' 指定されたパスが基準フォルダ内にあるかどうかを返します。
    ''' </summary>
    Private Shared Function IsInsideDirectory(ByVal basePath As String, ByVal targetPath As String) As Boolean
        ' Both paths are made absolute so segments like ".." are resolved before the prefix test.
        Dim fullBase As String = System.IO.Path.GetFullPath(basePath)
        ' The trailing separator keeps a sibling such as "C:\dl2\x" from matching base "C:\dl".
        If fullBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) = False Then
            fullBase = fullBase & System.IO.Path.DirectorySeparatorChar
        End If
        Dim fullTarget As String = System.IO.Path.GetFullPath(targetPath)
        ' Case is ignored; a target equal to the base with its trailing separator counts as
        ' inside.
        Return fullTarget.StartsWith(fullBase, System.StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' FTP サーバーからファイルをダウンロードし、ローカルのストリームに書き込みます。
    ''' </summary>
    ''' <param name="remoteFileName">ダウンロードするファイルのフルパスを含む名前を設定します。</param>
    ''' <param name="localStream">ローカルの書き込みストリームを指定します。</param>
    Public Function [Get](ByVal remoteFileName As String, ByVal localStream As System.IO.Stream) As Ftp.FtpFile Implements IFtpClient.Get
        ' Connects lazily before the transfer.
        If Not Me.Connected Then
            Me.Connect()
        End If

        ' The download goes through a temporary file, which is copied into the stream and then
        ' deleted, also when the download fails.
        Dim remoteTempFileName As String = System.IO.Path.GetTempFileName
        Try
            Dim result As Dart.Ssh.CopyResult = _baseClient.Get(remoteFileName, remoteTempFileName, Dart.Ssh.CopyMode.Normal)

            ' 1 KB copy buffer.
            Dim buffer(1023) As Byte

            Using tempStream As New System.IO.FileStream(remoteTempFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                ' Copies until the temporary file is exhausted, writing at localStream's current
                ' position without rewinding it first.
                While tempStream.Position < tempStream.Length

                    Dim size As Integer = tempStream.Read(buffer, 0, buffer.Length)
                    localStream.Write(buffer, 0, size)

                End While

            End Using

        Finally
            ' An exception from the download or copy still propagates after this cleanup.
            System.IO.File.Delete(remoteTempFileName)
        End Try

        ' Built from the stream itself; the file-based overloads wrap it again with their own name
        ' and size.
        Return _
            New Ftp.FtpFile(localStream, remoteFileName)

    End Function

    ''' <summary>
    ''' ローカル コンピュータからサーバーにファイルをコピーします。
    ''' </summary>
    ''' <param name="localFiles">アップロードするファイルの一覧を設定します。</param>
    ''' <param name="remoteRoot">アップロード先ディレクトリを設定します。</param>
    ''' <param name="subDirectories">サブディレクトリ内のファイルを含むかどうかを設定します。</param>
    Public Function Put(ByVal localFiles() As Ftp.FtpFile, ByVal remoteRoot As String, ByVal subDirectories As Boolean) As Ftp.FtpFile() Implements IFtpClient.Put
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot = remoteRoot & "/"
        End If

        Dim files As List(Of Ftp.FtpFile) = New List(Of Ftp.FtpFile)

        ' Each item is uploaded from its stream when it has no local file name, otherwise from
        ' that file name.
        For Each file As Ftp.FtpFile In localFiles

            If String.IsNullOrEmpty(file.LocalFileName) = True AndAlso file.LocalStream IsNot Nothing Then

                ' Streams that cannot both seek and read are passed over and leave no entry, so
                ' the result can be shorter than localFiles.
                If file.LocalStream.CanSeek = True AndAlso file.LocalStream.CanRead Then

                    ' Rewound so the upload starts at the first byte regardless of earlier reads.
                    file.LocalStream.Seek(0, IO.SeekOrigin.Begin)
                    files.Add(Me.Put(file.LocalStream, file.RemoteFileName))

                End If

            Else

                ' Items with a local file name take this path even if they also carry a stream.
                files.Add(Me.Put(file.LocalFileName, file.RemoteFileName))

            End If

        Next

        Return files.ToArray
    End Function

    ''' <summary>
    ''' ローカル コンピュータからサーバーにファイルをコピーします。
    ''' </summary>
    ''' <param name="localFileName">アップロードするファイルのフルパスを含む名前を設定します。</param>
    ''' <param name="remoteFileName">アップロード先ファイル名を設定します。</param>
    Public Function Put(ByVal localFileName As String, ByVal remoteFileName As String) As Ftp.FtpFile Implements IFtpClient.Put
        ' A blank local name is rejected; a blank remote name below falls back to the local file's
        ' name.
        If String.IsNullOrEmpty(localFileName.Trim) = True Then
            Throw New ArgumentException("要求された引数に無効な文字が含まれているか、引数が空か、または空白スペースのみが含まれています。", "localFileName")
        End If
        If String.IsNullOrEmpty(remoteFileName.Trim) = True Then
            remoteFileName = System.IO.Path.GetFileName(localFileName)
        End If

        Dim file As Ftp.FtpFile = Nothing

        ' FileShare.Read lets other processes read the file during the upload but not write to it.
        Using stream As New System.IO.FileStream(localFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            file = Me.Put(stream, remoteFileName)
            ' Replaced by a result carrying the local path, its length and Success, as in the
            ' file-based Get.
            file = _
                New Ftp.FtpFile(localFileName, remoteFileName, stream.Length, file.Count, Ftp.FtpFileStatus.Success)
        End Using

        Return file

    End Function

    ''' <summary>
    ''' ローカル コンピュータからサーバーにファイルをコピーします。
    ''' </summary>
    ''' <param name="localRoot">アップロードするファイルを検索するルートパスを設定します。</param>
    ''' <param name="searchPattern">アップロードする対象を指定する検索条件を設定します。</param>
    ''' <param name="remoteRoot">FTP サーバーに, ファイルをアップロードするフォルダ名を設定します。</param>
    ''' <param name="subDirectories">サブディレクトリ内のファイルを含めるかどうかを設定します。</param>
    ''' <param name="synchronize">ローカルのファイルとサーバーのファイルの同期をとるかどうかを設定します。</param>
    Public Function Put(ByVal localRoot As String, ByVal searchPattern As String, ByVal remoteRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As Ftp.FtpFile() Implements IFtpClient.Put
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot = remoteRoot & "/"
        End If

        localRoot = localRoot.Replace("/"c, "\"c)
        If localRoot.Length > 0 AndAlso localRoot.EndsWith("\") = False Then
            localRoot = localRoot & "\"
        End If

        Dim files As List(Of Ftp.FtpFile) = New List(Of Ftp.FtpFile)
        ' Only top-level files of localRoot matching searchPattern are taken; GetFiles with a
        ' pattern alone does not descend into subfolders.
        Dim local As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(localRoot)
        Dim localFileName As String
        Dim remoteFileName As String

        For Each file As System.IO.FileInfo In local.GetFiles(searchPattern)

            localFileName = file.FullName
            remoteFileName = file.Name

            If subDirectories = True Then
                remoteFileName = local.Name & "/" & remoteFileName
            End If

            ' E.g. remoteRoot "/in/" then gives "/in/logs/a.csv".
            remoteFileName = remoteRoot & remoteFileName

            ' Uploads one file at a time through the file-name overload; a failure throws out of
            ' the loop.
            files.Add(Me.Put(localFileName, remoteFileName))
        Next

        Return files.ToArray
    End Function

    ''' <summary>
    ''' ローカル コンピュータからサーバーにファイルをコピーします。
    ''' </summary>
    ''' <param name="localStream">アップロードする内容のはいったローカスストリームを設定します。</param>
    ''' <param name="remoteFileName">アップロード先ディレクトリを設定します。</param>
    Public Function Put(ByVal localStream As System.IO.Stream, ByVal remoteFileName As String) As Ftp.FtpFile Implements IFtpClient.Put
        If Not Me.Connected Then
            Me.Connect()
        End If

        ' Opens a remote write stream at offset 0, so data is written from the start of the remote
        ' file.
        Using remoteStream As System.IO.Stream = _baseClient.Put(remoteFileName, 0L)

            Dim buffer(8191) As Byte
            Dim size As Integer

            ' Seekable streams are rewound and sent whole; a non-seekable one is sent from its
            ' current position.
            If localStream.CanSeek Then
                localStream.Seek(0, IO.SeekOrigin.Begin)
            End If

            While True

                ' 8 KB blocks are copied until Read returns 0, which marks the end of the stream.
                size = localStream.Read(buffer, 0, buffer.Length)

                If size = 0 Then
                    Exit While
                End If

                remoteStream.Write(buffer, 0, size)

            End While

        End Using

        Return _
            New Ftp.FtpFile(localStream, remoteFileName)

    End Function

    ''' <summary>
    ''' サーバーのファイルを削除します。
    ''' </summary>
    ''' <param name="searchPattern">削除するファイルを指定する検索条件を設定します。</param>
    ''' <param name="subDirectories">サブディレクトリ内のファイルを含めるかどうかを設定します。</param>
    ''' <param name="removeEmptyDirectories">すべてのサブディレクトリから空のディレクトリを削除します。 </param>
    Public Function Delete(ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As Ftp.FtpFile() Implements IFtpClient.Delete
        ' An empty root stays empty after normalization, so the listing uses an empty path.
        Return Me.Delete(String.Empty, searchPattern, subDirectories, removeEmptyDirectories)
    End Function

    ''' <summary>
    ''' サーバーのファイルを削除します。
    ''' </summary>
    ''' <param name="remoteRoot">削除するファイルのあるフォルダを設定します。</param>
    ''' <param name="remoteFileName">削除するファイルのディレクトリ付きファイル名を設定します。</param>
    Public Function Delete(ByVal remoteRoot As String, ByVal remoteFileName As String) As Ftp.FtpFile Implements IFtpClient.Delete
        If Not Me.Connected Then
            Me.Connect()
        End If

        ' Normalized to forward slashes with a trailing slash before joining, e.g. "out" and
        ' "a.txt" give "out/a.txt".
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot = remoteRoot & "/"
        End If

        Dim remoteFullName As String = remoteRoot & remoteFileName

        ' Server errors propagate; when this returns, the status is always Deleted.
        _baseClient.Remove(remoteFullName)

        Return _
            New Ftp.FtpFile(remoteFileName, Ftp.FtpFileStatus.Deleted)

    End Function

    ''' <summary>
    ''' サーバーのファイルを削除します。
    ''' </summary>
    ''' <param name="remoteRoot">削除するファイルのあるフォルダを設定します。</param>
    ''' <param name="searchPattern">削除するファイルを指定する検索条件を設定します。</param>
    ''' <param name="subDirectories">サブディレクトリ内のファイルを含めるかどうかを設定します。</param>
    ''' <param name="removeEmptyDirectories">すべてのサブディレクトリから空のディレクトリを削除します。 </param>
    Public Function Delete(ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As Ftp.FtpFile() Implements IFtpClient.Delete
        If Not Me.Connected Then
            Me.Connect()
        End If

        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot = remoteRoot & "/"
        End If

        Dim files As List(Of Ftp.FtpFile) = New List(Of Ftp.FtpFile)
        Dim remoteFileName As String
        Dim status As Ftp.FtpFileStatus
        Dim result As Dart.Ssh.RemoveResult()

        ' Entries are selected by the same regular-expression filtering as List.
        For Each entry As Ftp.ListEntry In Me.List(searchPattern, remoteRoot, True)

            ' Unknown entries and the "." and ".." references are skipped, so the current and
            ' parent directories are never removed.
            If entry.Type <> Ftp.EntryType.Unknown AndAlso entry.Name <> "." Then

                If entry.Name = ".." Then Continue For

                remoteFileName = entry.Path & If(String.IsNullOrEmpty(entry.Path), entry.Name, entry.Name.Replace(entry.Path, String.Empty))

                ' When the entry has no Path, the name is joined to remoteRoot instead, e.g. root
                ' "out/" and "a.txt" give "out/a.txt".
                If String.IsNullOrEmpty(entry.Path) = True Then
                    remoteFileName = remoteRoot & entry.Name
                End If

                status = Ftp.FtpFileStatus.Deleted

                Select Case entry.Type

                    Case Ftp.EntryType.Directory
                        result = _baseClient.RemoveDirectory(remoteFileName)
                        ' An empty RemoveResult array from RemoveDirectory is recorded as
                        ' DirectoryEmpty instead of Deleted.
                        If result.Length = 0 Then
                            status = Ftp.FtpFileStatus.DirectoryEmpty
                        End If

                    ' Symbolic links are removed the same way as files.
                    Case Ftp.EntryType.File, Ftp.EntryType.SymbolicLink
                        _baseClient.Remove(remoteFileName)

                End Select

                ' Recorded under the entry's name rather than its full path; an entry type matched
                ' by neither case is still recorded as Deleted without a server call.
                files.Add(New Ftp.FtpFile(entry.Name, status))

            End If

        Next

        Return files.ToArray

    End Function

End Class

End Namespace
