' Carries out the custom steps of a device-maintenance script. Each private handler carries an
' InvokeAttribute key and takes one Object array, which usually holds a ServerEntity first, then
' an FTP client, the current ActionEntity and string parameters from the script. The handlers back
' up remote files into password-protected zips and read version, network and schedule values into
' the ServerEntity. They also upload setting files, sort downloaded files into WorkDirectory,
' delete truncation targets and wait on ping replies, reporting through OnProcessStateChange,
' OnActionExecution and OnStatusChanged. _recentFileName is set by the two zip-producing handlers
' and read by later extract, check, skip-directory and restore steps, so those must follow a
' backup in the same instance. _command comes from Load, the mapping file is cached on first use,
' and server.State and server parameters pass values between handlers.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Net
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions
Imports Midarel.SFC.Connects
Imports Midarel.Entity
Imports Midarel.Manager
Imports Midarel.SFC.Entity
Imports Midarel.Controller
Imports Midarel.Attribute
Imports PSC.Framework
Imports PSC.Framework.Attribute
Imports PSC.Framework.Net
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.Serialization
Imports PSC.Framework.Util
Imports Midarel.Common
Imports Midarel.Common.Util
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Utility
Imports PSC.Framework.Security.Cryptography
Imports System.Text
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports Dart.Ssh
Imports IFtpClient = Midarel.IT.Connects.IFtpClient

Namespace Controller
    Public Class ProxyInvoker
        Inherits AbstractInvoker

#Region " Declarations "

        ''' <summary>
        ''' Full local path of the last zip written by BackupManufacture or RestoreZipManufacture.
        ''' ExtractFiles, CheckExists, BackupManufactureDirectorySkip and the "restore" branch of
        ''' UploadSettingHistory split it back into directory and file name, so in the same instance
        ''' they only find a real archive after one of those two handlers has run; before that the
        ''' field is Nothing.
        ''' </summary>
        Private _recentFileName As String
        ''' <summary>
        ''' Script definition file, built in the constructor. Load reads it as plain XML when it
        ''' ends in ".xml" and as an encrypted file otherwise.
        ''' </summary>
        Private _path As String
        ''' <summary>
        ''' Command definition filled by Load. TruncateSpecificDataFiles and
        ''' TruncateSpecificDataCommon look up device truncation data here, so Load has to run
        ''' before either of them; TruncateSpecificData instead receives its Command in the argument
        ''' array.
        ''' </summary>
        Private _command As Command
#End Region

#Region " Property "

        ''' <summary>
        ''' Local folder used by most handlers: the default zip location, the DefNo file, the merged
        ''' machine JSON, downloaded files and definition subfolders. Nothing in this class assigns
        ''' it, so the caller must set it before running handlers that use it.
        ''' </summary>
        Public Property WorkDirectory As String

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ProxyInvoker"/> class.
        ''' </summary>
        Public Sub New()
            ' Path.Combine returns the setting alone when the "Script" setting is already a rooted
            ' path, so either an absolute path or a name relative to the application folder works.
            _path = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Script"))
        End Sub

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' 定義された処理定義を読み込みます。
        ''' </summary>
        Public Overrides Sub Load()
            ' The extension check ignores case, so ".XML" also takes the plain path; every other
            ' extension is treated as an encrypted copy of the same XML.
            If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                Dim serializer As New XmlFileSerializer(Of Command)
                _command = serializer.Deserialize(_path)
            Else
                Using fs As New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using ms As New MemoryStream
                        ' VB array bounds name the last index, so subtracting one gives an array
                        ' exactly as long as the file; an empty file yields a zero-length array.
                        Dim buffer As Byte() = New Byte(CInt(fs.Length - 1)) {}
                        fs.Read(buffer, 0, buffer.Length)
                        ' The whole file content is decrypted into ms with the literal key, and
                        ' the result is the XML that the ".xml" branch would read directly.
                        Dim Decoder As New RijndaelManager
                        Decoder.Decrypt(ms, buffer, "<encryption-key>")
                        ' ToArray copies the plaintext into a new stream positioned at zero, so
                        ' the serializer reads from the start without ms having to be rewound.
                        Using ms2 As New MemoryStream(ms.ToArray)
                            Dim serializer As New XmlFileSerializer(Of Command)
                            _command = serializer.Deserialize(ms2)
                        End Using
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Backups the manufacture.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("backup_manufacture")> _
        Private Sub BackupManufacture(ByVal args As Object())
            ' Expected arguments: args(0) the server, args(1) "format/password", args(2) the
            ' definition name for ManufactureManager.Load, and args(3) either "?AVOIDANCE" or a
            ' value CBool accepts. Any further elements that are FtpFile arrays, wherever they
            ' appear, become the explicit backup file list. The zip path is recorded in
            ' _recentFileName for later steps.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            ' The text before the first "/" is used as a DateTime format for the current time, so
            ' a format of "HHmmss" at 14:05:09 produces "140509.zip". A string without "/" makes
            ' the password lookup that follows throw IndexOutOfRangeException.
            Dim zip As String = String.Format("{0}.zip", DateTime.Now.ToString(CStr(args(1)).Split(Convert.ToChar("/"))(0)))
            Dim pass As String = CStr(args(1)).Split(Convert.ToChar("/"))(1)
            Dim createdDefinitionName As String = CStr(args(2))
            Dim list As New List(Of FtpFile)
            ' Every element of the array is tested, so BackupManufactureDirectorySkip can append
            ' one FtpFile array per directory after the four fixed arguments and all of them are
            ' merged here.
            For Each item As Object In args
                If TypeOf (item) Is FtpFile() Then
                    list.AddRange(DirectCast(item, FtpFile()))
                End If
            Next

            ' The manager needs its work directory, zip name, password and server set before Load,
            ' and Backup later uses them.
            Dim manager As New ManufactureManager
            manager.WorkDirectory = Me.WorkDirectory
            manager.ZipFileName = zip
            manager.Password = pass
            manager.Server = server
            manager.Load(createdDefinitionName)
            ' OrElse stops at the "?AVOIDANCE" test, so that literal never reaches CBool, which
            ' could not convert it. Any other text must be convertible by CBool ("True", "False",
            ' a number), or an InvalidCastException is thrown.
            If String.Equals(CStr(args(3)), "?AVOIDANCE", StringComparison.InvariantCultureIgnoreCase) OrElse CBool(args(3)) Then
                Dim sb As New StringBuilder
                ' With avoidance the zip goes to "<all-users data>\backup\<server name>\<14-digit
                ' timestamp>" instead of WorkDirectory. The directory is changed after Load, so
                ' only where the backup is written moves.
                sb.AppendFormat("{0}\backup\", AppUtils.GetAllUsersAppDataPath)
                sb.Append(server.Name)
                sb.Append("\")
                sb.Append(DateTime.Now.ToString("yyyyMMddHHmmss"))
                manager.WorkDirectory = sb.ToString
                If Not Directory.Exists(manager.WorkDirectory) Then
                    Directory.CreateDirectory(manager.WorkDirectory)
                End If

            End If
            ' An empty list selects the parameterless Backup overload; otherwise only the
            ' collected files are handed over.
            If list.Count = 0 Then
                manager.Backup()
            Else
                manager.Backup(list.ToArray)
            End If
            ' Built from manager.WorkDirectory after any avoidance change, so later handlers find
            ' the zip wherever it was actually written.
            Me._recentFileName = Path.Combine(manager.WorkDirectory, manager.ZipFileName)
        End Sub

        ''' <summary>
        ''' Backups the manufacture directory skip.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("backup_manufacture_skipdir")> _
        Private Sub BackupManufactureDirectorySkip(ByVal args As Object())
            ' action.Request is split by StringUtils.SplitData. data(1) holds ";"-separated
            ' directory specs, data(3) to data(5) become BackupManufacture's args(1) to args(3),
            ' and data(6) decides whether failing directories are skipped. Files are fetched per
            ' directory, BackupManufacture builds the zip, and a second manager on the same zip
            ' then receives the skipped and empty directory lists.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim action As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim data As String() = StringUtils.SplitData(action.Request)
            Dim invokeArguments As New List(Of Object)
            invokeArguments.Add(server)
            ' data(3) is the "format/password" string, so the same text is split again below for
            ' the password.
            invokeArguments.Add(data(3))
            invokeArguments.Add(data(4))
            invokeArguments.Add(data(5))

            'ディレクトリセット情報
            Dim requestDirectory As String() = data(1).Split(Convert.ToChar(";"))

            'ファイル対象格納ディレクトリ（末尾スラッシュつけがドキュメントには無いのだなー）
            Dim targetDirectory As New List(Of String)
            Dim fileName As New List(Of String)
            For Each item As String In requestDirectory
                targetDirectory.Add(item.Substring(item.IndexOf("/"), item.LastIndexOf("/") - item.IndexOf("/") + 1))
                If item.IndexOf("*") > -1 AndAlso item.IndexOf("*") <> item.Length - 1 Then
                    fileName.Add(item.Substring(item.IndexOf("*")))
                Else
                    fileName.Add(String.Empty)
                End If
            Next

            ' removeMap gathers directories skipped after a protocol error; targetDirectories
            ' gathers directories whose fetch returned no files. Both go to the manager after the
            ' zip exists.
            Dim removeMap As New LogCollection
            Dim targetDirectories As New List(Of String)
            For get_i As Integer = 0 To targetDirectory.Count - 1
                ' For these two system types a change-directory reply other than 250 drops the
                ' directory silently: nothing is fetched, it enters neither list and no execution
                ' notice is raised.
                Select Case server.SystemType
                    Case SystemTypes.S50000TUE,
                         SystemTypes.SUTEC7

                        If ftp.Invoke(FtpCommand.ChangeDirectory, targetDirectory(get_i), False).Response.Code <> 250 Then
                            '異常時
                            Continue For
                        End If
                End Select
                Try
                    ' The returned array is appended even when empty, because an empty FtpFile
                    ' array still passes BackupManufacture's type test; an empty result also marks
                    ' the directory as empty.
                    Dim files As FtpFile() = ftp.Get(targetDirectory(get_i), fileName(get_i), False)
                    invokeArguments.Add(files)
                    If files.Length = 0 Then
                        targetDirectories.Add(targetDirectory(get_i))
                    End If
                Catch ex As ProtocolException
                    ' With data(6) equal to "SKIP" (any case) the failing directory is logged,
                    ' reported and skipped; otherwise the original exception is rethrown unchanged
                    ' and the whole backup is abandoned.
                    If String.Equals("SKIP", data(6), StringComparison.OrdinalIgnoreCase) Then
                        removeMap.Add(New LogEntity With {
                                      .FileName = targetDirectory(get_i)
                                      })
                        OnActionExecution(server, New ActionEntity With {
                                          .Request = String.Format("SKIP DIRECTORY : {0} [{1}]", targetDirectory(get_i), ex.Message)
                                          }, Nothing)
                        Continue For
                    Else
                        Throw
                    End If
                End Try

                ' A clone is reported so the original action's Request, still needed for nothing
                ' else here but shared with the caller, stays untouched; the notice reads
                ' "<directory> <pattern>".
                Dim executioner As ActionEntity = action.Clone()
                executioner.Request = String.Format("{0} {1}", targetDirectory(get_i), fileName(get_i))
                OnActionExecution(server, executioner, Nothing)
            Next
            ' BackupManufacture sets _recentFileName, which the following lines rely on to reopen
            ' the same zip.
            BackupManufacture(invokeArguments.ToArray)

            Dim manager As New ManufactureManager
            ' _recentFileName already reflects a move to the avoidance backup folder, so the
            ' second manager points at the real zip location.
            manager.WorkDirectory = Path.GetDirectoryName(Me._recentFileName)
            ' The zip name is the one BackupManufacture created, and the password comes from the
            ' same data(3) string that BackupManufacture received.
            manager.ZipFileName = Path.GetFileName(Me._recentFileName)
            manager.Password = data(3).Split(Convert.ToChar("/"))(1)
            manager.Server = server
            manager.AddSkipTxt(removeMap)
            manager.AddEmptyDirectory(targetDirectories)
        End Sub

        ''' <summary>
        ''' Extracts the files.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("extract_files")> _
        Private Sub ExtractFiles(ByVal args As Object())
            ' Works on the zip recorded in _recentFileName, so a backup handler must have run
            ' earlier in this instance. Only the part of args(3) after "/" is used, as the
            ' password; args(4) names the definition to Load before Extract.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim pass As String = CStr(args(3)).Split(Convert.ToChar("/"))(1)
            Dim setting As String = CStr(args(4))

            Dim manager As New ManufactureManager
            manager.WorkDirectory = Path.GetDirectoryName(Me._recentFileName)
            manager.ZipFileName = Path.GetFileName(Me._recentFileName)
            manager.Password = pass
            manager.Server = server
            manager.Load(setting)
            manager.Extract()
        End Sub

        ''' <summary>
        ''' Analyzes the version rom.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("rom_version")> _
        Private Sub AnalyzeRomVersion(ByVal args As Object())
            ' The raw text in args(1) is passed unchanged to ServerEntity.SetRomInformation, which
            ' does all the parsing.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim data As String = CStr(args(1))
            server.SetRomInformation(data)
        End Sub

        ''' <summary>
        ''' Analyzes the BAC version.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("bac_version")>
        Private Sub AnalyzeBacVersion(ByVal args As Object())
            ' Nothing remote is read: the version becomes the lower-cased text of
            ' server.ServerType and the release date becomes the current local time.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            server.Version = server.ServerType.ToString.ToLowerInvariant
            server.Release = DateTime.Now
        End Sub
        ''' <summary>
        ''' Analyzes the version CT.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("tcs_ct_version")> _
        Private Sub AnalyzeTcsCtVersion(ByVal args As Object())
            ' args(3) to args(6) name server parameters for the CT, UI, web and EM versions, each
            ' paired with a "<name>_Release" parameter. The array length decides how many are
            ' processed: with five elements only CT and UI are handled. The CT and UI parameters
            ' and their release entries must exist; the web and EM ones are skipped when absent.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim cVersion As String = args(3).ToString
            ' String.Format with "{0}" returns the name unchanged, so the parameter is looked up
            ' by exactly the text in args(3).
            server.Version = server.GetParameter(String.Format("{0}", cVersion)).ToString
            ' Passing a property ByRef makes VB copy the value back after the call, and TryParse
            ' writes DateTime.MinValue on failure, so an unparsable release text sets Release to
            ' MinValue. Parsing uses the current culture, which matches the DateTime that
            ' GetFileTimeStamp stores and ToString turns back into text.
            DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", cVersion)).ToString, server.Release)
            If args.Length < 5 Then
                Return
            End If
            Dim uiVersion As String = args(4).ToString
            server.UIVersion = server.GetParameter(String.Format("{0}", uiVersion)).ToString
            DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", uiVersion)).ToString, server.UIRelease)
            If args.Length < 6 Then
                Return
            End If
            Dim webVersion As String = args(5).ToString
            Dim pVar As Object = server.GetParameter(String.Format("{0}", webVersion))
            If pVar IsNot Nothing Then
                server.WebVersion = pVar.ToString
                DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", webVersion)).ToString, server.WebRelease)
            End If
            If args.Length < 7 Then
                Return
            End If
            Dim emVersion As String = args(6).ToString
            Dim eVar As Object = server.GetParameter(String.Format("{0}", emVersion))
            If eVar IsNot Nothing Then
                server.EMVersion = eVar.ToString
                DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", emVersion)).ToString, server.EMRelease)
            End If
        End Sub

        ''' <summary>
        ''' Gets the TSC CT version exe.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("get_tsc_ct_version_exe")> _
        Private Sub GetTscCtVersionFromExe(ByVal args As Object())
            ' Downloads the remote executable named in args(3) to a temporary file and stores its
            ' ProductVersion under the parameter named in args(4).
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim exeName As String = args(3).ToString
            Dim versionName As String = args(4).ToString
            Dim tempName As String = IO.Path.GetTempFileName
            Try
                ' GetTempFileName has already created an empty file at tempName, and the download
                ' is written to that path.
                Dim file As FtpFile = ftp.Get(exeName, tempName)
                Dim info As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(tempName)

                server.SetParameter(versionName, info.ProductVersion)
            Catch ex As ProtocolException
                ' A message starting with "550", the FTP "file unavailable" reply, is tolerated
                ' and leaves the parameter unset. Any other protocol error is wrapped in a
                ' ScriptException carrying the action from args(2).
                If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim action As ActionEntity = DirectCast(args(2), ActionEntity)
                    Throw New ScriptException(action, ex)
                End If
            Finally
                ' Runs on success and failure alike, so no temporary copy is left behind.
                System.IO.File.Delete(tempName)
            End Try
        End Sub

        ''' <summary>
        ''' ファイルのタイムスタンプを取得します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("get_file_timestamp")> _
        Private Sub GetFileTimeStamp(ByVal args As Object())
            ' Stores the timestamp of the remote file in args(3) as "<args(4)>_Release", the key
            ' that AnalyzeTcsCtVersion later reads.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)

            Dim remoteName As String = args(3).ToString
            Try
                Dim listing As Listing = ftp.List(remoteName, True)
                Dim releaseDate As DateTime = DateTime.Now
                ' Only the first listing entry is used, in the "MM-dd-yy hh:mmtt" listing layout.
                ' When the text does not match, TryParseExact resets releaseDate to
                ' DateTime.MinValue, so that value, not the current time set just above, is
                ' stored.
                DateTime.TryParseExact(listing(0).TimeStamp, "MM-dd-yy hh:mmtt", DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None, releaseDate)
                server.SetParameter(String.Format("{0}_Release", args(4).ToString), releaseDate)
            Catch ex As ProtocolException
                ' As in GetTscCtVersionFromExe, a "550" reply means the file is absent and nothing
                ' is stored; other protocol errors become a ScriptException for the action in
                ' args(2).
                If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim action As ActionEntity = DirectCast(args(2), ActionEntity)
                    Throw New ScriptException(action, ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Confirms the target server version.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("confirm_target_server_version")> _
        Private Sub ConfirmTargetServerVersion(ByVal args As Object())
            ' Needs the "SystemDefault" parameter to hold a SystemModelDefault; its
            ' SoftwareVersion is checked against the server by UploadVersionValidator.Validate,
            ' which is passed True as its third argument.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            Midarel.IT.Manager.UploadVersionValidator.Validate(server, [default].SoftwareVersion, True)
        End Sub

        ''' <summary>
        ''' Confirms the target server version.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("confirm_target_server_each_version")> _
        Private Sub ConfirmTargetServerEachVersion(ByVal args As Object())
            ' Same source of expected values as the previous handler, but both the software and
            ' the web version are passed to ValidateRomAndWeb.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            Midarel.IT.Manager.UploadVersionValidator.ValidateRomAndWeb(server, [default].SoftwareVersion, [default].WebVersion)
        End Sub

        ''' <summary>
        ''' Gets the web version.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("get_web_information")> _
        Private Sub GetWebInformation(ByVal args As Object())
            ' args(1) is a ";"-separated list of file names, and every element from args(2) on
            ' must be an FtpFile array, because DirectCast throws on anything else. Header lines
            ' of the chosen file are handed to WebVersionManager.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim source As New List(Of FtpFile)
            For get_i As Integer = 2 To args.Length - 1
                source.AddRange(DirectCast(args(get_i), FtpFile()))
            Next
            Dim files As New List(Of String)(args(1).ToString.Split(Convert.ToChar(";")))
            ' Picks the first successfully transferred file whose name matches one of the
            ' ';'-separated names, ignoring case. If none matches, nothing is read.
            Dim file As FtpFile = source.FindAll(Function(x) x.Status = FtpFileStatus.Success).Find(Function(x) files.Exists(Function(y) Path.GetFileName(x.RemoteFileName).Equals(y, StringComparison.OrdinalIgnoreCase)))
            If file Is Nothing Then
                Return
            End If
            ' The loop condition lets Count reach 4 before stopping, so at most the first four
            ' lines are read.
            Dim list As New List(Of String)
            ' Disposing the reader also closes the file's LocalStream, so the downloaded content
            ' cannot be read again after this.
            Using reader As New StreamReader(file.LocalStream)
                While Not reader.EndOfStream AndAlso list.Count <= 3
                    list.Add(reader.ReadLine)
                End While
            End Using
            Using ms = New MemoryStream
                ' The writer is flushed per line but never disposed, because disposing it would
                ' close ms before WebVersionManager reads it.
                Dim sw As New StreamWriter(ms)
                For Each item In list
                    ' Only lines starting with " * " are kept and every " * " in them is removed,
                    ' so " * Version 2.1" becomes "Version 2.1".
                    If item.StartsWith(" * ", StringComparison.InvariantCultureIgnoreCase) Then
                        sw.WriteLine(item.Replace(" * ", ""))
                        sw.Flush()
                    End If
                Next
                ' Rewinding is needed because writing left the position at the end and the manager
                ' reads from the current position.
                ms.Seek(0, SeekOrigin.Begin)
                Dim manager As New Midarel.IT.Manager.WebVersionManager
                manager.SetWebInformation(server, ms)
            End Using

        End Sub

        ''' <summary>
        ''' Gets the bac latest version from log.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("get_bac_latest_version_log")>
        Private Sub GetBacLatestVersionFromLog(ByVal args As Object())
            ' args(3) is the file mask, args(4) the remote directory and args(5), when present,
            ' the key written for "Software start" lines. Only the newest matching file is
            ' downloaded and parsed; with no match the method returns without touching the server.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim fileMask As String = CStr(args(3))
            Dim directory As String = CStr(args(4))
            Dim listing As Listing = ftp.List(directory, fileMask, True)
            Dim entries As New List(Of ListEntry)
            For Each entry As ListEntry In listing
                entries.Add(entry)
            Next
            If entries.Count = 0 Then
                Return
            End If
            ' Sorts ascending by CompareEntryTimeStamp, so the last element is the newest entry,
            ' and of equal timestamps the one whose name sorts last.
            entries.Sort(New Comparison(Of ListEntry)(AddressOf CompareEntryTimeStamp))
            Dim targetEntry As ListEntry = entries(entries.Count - 1)
            ' Names already starting with "/" are used as full paths; others are prefixed with the
            ' entry's Path. The file is fetched into a new in-memory stream.
            Dim file As FtpFile = ftp.[Get](If(targetEntry.Name.StartsWith("/"), targetEntry.Name, targetEntry.Path & targetEntry.Name), New MemoryStream)
            Dim specificKey As String = If(args.Length > 5, CStr(args(5)), "")
            ExtractVersionFromLog(file, server, specificKey)
        End Sub
        ''' <summary>
        ''' Ties on the timestamp fall back to a case-insensitive name comparison, so "b.log" sorts
        ''' after "A.log" and the choice of newest file is deterministic.
        ''' </summary>
        Private Shared Function CompareEntryTimeStamp(ByVal x As ListEntry, ByVal y As ListEntry) As Integer
            Dim compareValue As Integer = DateTime.Compare(ConvertTimeStamp(x.TimeStamp), ConvertTimeStamp(y.TimeStamp))
            If compareValue = 0 Then
                compareValue = String.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase)
            End If
            Return compareValue
        End Function
        ''' <summary>
        ''' Handles listing stamps of the form "&lt;month&gt; &lt;day&gt; &lt;hh:mm&gt;" or
        ''' "&lt;month&gt; &lt;day&gt; &lt;year&gt;", split at the last space: "Jan 5 10:15" gives
        ''' date part "Jan 5" and time part "10:15".
        ''' </summary>
        Private Shared Function ConvertTimeStamp(ByVal timeStamp As String) As DateTime
            Dim separatorIndex As Integer = timeStamp.LastIndexOf(" "c)
            Dim datePart As String = timeStamp.Substring(0, separatorIndex).Trim()
            Dim timePart As String = timeStamp.Substring(separatorIndex + 1)
            ' When the date part has no year, DateTime.Parse supplies the current year; a date more
            ' than a day ahead of today is then moved back a year.
            Dim parsedDate As DateTime = DateTime.Parse(datePart, System.Globalization.CultureInfo.InvariantCulture)
            ' A time separator in the last token means a clock time; otherwise the token is taken
            ' as a year.
            If timePart.Contains(CultureInfo.InvariantCulture.DateTimeFormat.TimeSeparator) Then
                Dim parsedTime As DateTime = DateTime.Parse(timePart, CultureInfo.InvariantCulture)

                ' Only hour and minute are added to the parsed date, which has a midnight time, so
                ' any seconds in the token are dropped.
                Dim result As DateTime = parsedDate.AddHours(parsedTime.Hour).AddMinutes(parsedTime.Minute)
                If parsedDate > DateTime.Today.AddDays(1) Then
                    result = result.AddYears(-1)
                End If
                Return result
            Else
                ' Int32.Parse throws when the token is neither a time nor a number.
                Dim parsedYear As Integer = Int32.Parse(timePart, CultureInfo.InvariantCulture)

                Return New Date(parsedYear, parsedDate.Month, parsedDate.Day)
            End If
        End Function
        ''' <summary>
        ''' Extracts the version from log.
        ''' </summary>
        ''' <param name="file">The file.</param>
        ''' <param name="server">The server.</param>
        Private Sub ExtractVersionFromLog(ByVal file As FtpFile, ByVal server As ServerEntity, Optional ByVal specificKey As String = "")
            ' Collects every line mentioning any of the three markers, then treats each as
            ' comma-separated with the event text in field 2 and the version text in field 3. Each
            ' selected line must have at least four fields, or indexing throws. The results are
            ' written as "key:version" lines for UpgradeManager.GetBacVersion, whose map is copied
            ' into server parameters.
            Dim list As New List(Of String)
            Dim keyCheck As String = "Application start"
            'Asisと他機種で比較項目が違う。
            Dim bacnetAccessAgentKeyCheck As String = "BACnet library initialize"
            Dim software As String = "Software start"
            ' The stream was just filled by the download, so it is rewound before reading.
            file.LocalStream.Seek(0, SeekOrigin.Begin)
            Using streamer As New StreamReader(file.LocalStream)
                While Not streamer.EndOfStream
                    Dim content As String = streamer.ReadLine()
                    ' Markers are matched anywhere in the line, but the branches below test the
                    ' start of field 2 only, so a line whose marker sits elsewhere is collected
                    ' yet writes nothing.
                    If content.IndexOf(keyCheck, StringComparison.InvariantCultureIgnoreCase) > -1 OrElse content.IndexOf(bacnetAccessAgentKeyCheck, StringComparison.InvariantCultureIgnoreCase) > -1 OrElse content.IndexOf(software, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                        list.Add(content)
                    End If
                End While
            End Using
            Dim manager As New Midarel.IT.Manager.UpgradeManager
            Using ms As New MemoryStream
                Dim sw As New StreamWriter(ms)
                For Each meta In list
                    Dim split As String() = meta.Split(Convert.ToChar(","))
                    If split(2).StartsWith(keyCheck, StringComparison.InvariantCultureIgnoreCase) Then
                        ' "Warm Start Ver1.23-b" loses the prefix and is cut at the first "-",
                        ' giving "1.23".
                        Dim version As String = split(3).Replace("Warm Start Ver", String.Empty)
                        Dim cutIndex As Integer = version.IndexOf("-", StringComparison.InvariantCultureIgnoreCase)
                        If cutIndex > -1 Then
                            version = version.Substring(0, cutIndex)
                        End If
                        sw.WriteLine(String.Format("{0}:{1}", manager.GetBACnetAacKey, version))
                        sw.Flush()
                    ElseIf split(2).StartsWith(bacnetAccessAgentKeyCheck, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Replace removes every "Ver" in the field and the text is cut at the
                        ' first space, so "Ver2.0 build" gives "2.0".
                        Dim version As String = split(3).Replace("Ver", String.Empty)
                        Dim cutIndex As Integer = version.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If cutIndex > -1 Then
                            version = version.Substring(0, cutIndex)
                        End If
                        sw.WriteLine(String.Format("{0}:{1}", manager.GetBACnetLibKey, version))
                        sw.Flush()
                    ElseIf split(2).StartsWith(software, StringComparison.InvariantCultureIgnoreCase) Then
                        ' A field 3 of "VER 3.1 x" or "OdCs3 VER3.1 x" gives "3.1". With no
                        ' specificKey the line is written as ":3.1".
                        Dim version As String = split(3)
                        ' The search is case-sensitive, so a lower-case "ver" is not stripped and
                        ' the field is only cut at its first space.
                        Dim markIndex As Integer = version.IndexOf("VER", StringComparison.Ordinal)
                        If markIndex > -1 Then
                            version = version.Substring(markIndex + 3).TrimStart()
                        End If
                        Dim cutIndex As Integer = version.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If cutIndex > -1 Then
                            version = version.Substring(0, cutIndex)
                        End If
                        sw.WriteLine(String.Format("{0}:{1}", specificKey, version))
                        sw.Flush()
                    End If
                Next
                ms.Seek(0, SeekOrigin.Begin)
                ' GetBacVersion builds the map from the written lines for this ServerType. Entries
                ' whose value text is empty are skipped, so an existing parameter keeps its
                ' earlier value.
                Dim map As System.Collections.IDictionary = manager.GetBacVersion(server.ServerType, ms)
                For Each key As String In map.Keys
                    If Not String.IsNullOrEmpty(map(key).ToString) Then
                        server.SetParameter(key, map(key))
                    End If
                Next
            End Using
        End Sub
        ''' <summary>
        ''' Sets the BAC version.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("set_bac_version")>
        Private Sub SetBacVersion(ByVal args As Object())
            ' args(1) names the server parameter holding the version, for example a key written by
            ' ExtractVersionFromLog. CStr of a missing parameter gives Nothing, so a missing or
            ' empty value raises InvalidOperationException and stops the script.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim address As String = CStr(args(1))
            server.Version = CStr(server.GetParameter(address))
            If String.IsNullOrEmpty(server.Version) Then
                Throw New InvalidOperationException("BACnetバージョンが取得出来ませんでした。")
            End If
        End Sub

        ''' <summary>
        ''' Gets the chiller remote version.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("get_chiller_version_from_ctl")> _
        Private Sub GetChillerRemoteVersionFromCtl(ByVal args As Object())
            ' Downloads the remote file in args(3) to a temporary file. Its whole trimmed text
            ' becomes server.Version and is also stored under the parameter named in args(4). FTP
            ' errors are not caught here and propagate after the temporary file is deleted.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim fullName As String = args(3).ToString
            Dim applicationName As String = args(4).ToString

            Dim tempName As String = Path.GetTempFileName
            Try
                Dim downloaded As FtpFile = ftp.Get(fullName, tempName)

                server.Version = File.ReadAllText(tempName).Trim()
                server.SetParameter(applicationName, server.Version)
            Finally
                File.Delete(tempName)
            End Try
        End Sub

        ''' <summary>
        ''' Analyzes the version wifi control.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("wifi_control_version")> _
        Private Sub AnalyzeWifiControlVersion(ByVal args As Object())
            ' Parsing of the text in args(1) is done entirely by
            ' VersionAnalyzeManager.AnalyzeForWifiControl.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim analyzer As New Midarel.IT.Manager.VersionAnalyzeManager
            analyzer.AnalyzeForWifiControl(server, args(1).ToString)
        End Sub
        ''' <summary>
        ''' Analyzes the network status.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("network_status")> _
        Private Sub AnalyzeNetworkStatus(ByVal args As Object())
            ' args(1) is command output split on line feeds. Any trailing carriage return is
            ' removed by Trim before the label test and does not affect the address match.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim [string] As String = CStr(args(1))
            Dim split As String() = [string].Split(Convert.ToChar(ControlChars.Lf))
            Dim regex As New Regex("(?<ADDRESS>\d{1,3}.\d{1,3}.\d{1,3}.\d{1,3})")
            For Each line As String In split
                If line.Trim.StartsWith("Network Mask", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim match As Match = regex.Match(line)
                    If match.Success Then
                        ' A labelled line without an address clears the value, and when a label
                        ' repeats, the last matching line wins.
                        server.Netmask = match.Result("${ADDRESS}")
                    Else
                        server.Netmask = String.Empty
                    End If
                ElseIf line.Trim.StartsWith("Default Gateway", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim match As Match = regex.Match(line)
                    If match.Success Then
                        server.Gateway = match.Result("${ADDRESS}")
                    Else
                        server.Gateway = String.Empty
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Analyzes the IPC pc dead line time.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("deadline_time")> _
        Private Sub AnalyzeDeadLineTime(ByVal args As Object())
            ' Only two system types are handled; any other leaves the server unchanged.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Select Case server.SystemType
                Case SystemTypes.S8000TUE
                    ' For S8000TUE args(1) is a downloaded FtpFile whose first three bytes are raw
                    ' numbers: bytes 2, 30 and 15 give ProhibitedTime(1) = "02:30" and
                    ' MonthlyReport = "15". The local copy is deleted afterwards.
                    Dim file As FtpFile = DirectCast(args(1), FtpFile)
                    Dim buffer As Byte() = New Byte(2) {}
                    Using fs = New FileStream(file.LocalFileName, FileMode.Open, FileAccess.Read)
                        fs.Read(buffer, 0, buffer.Length)
                    End Using
                    server.ProhibitedTime(1) = String.Format("{0:D2}:{1:D2}", buffer(0), buffer(1))
                    server.MonthlyReport = String.Format("{0:D2}", buffer(2))
                    System.IO.File.Delete(file.LocalFileName)
                Case SystemTypes.DT868
                    ' For DT868 args(1) is text, and the second-to-last element after splitting on
                    ' line feeds is used; with a trailing line feed that is the last real line, so
                    ' "...\n03:45\n" gives "03:45". Text with no line feed at all makes the index
                    ' negative and throws.
                    Dim time As String = CStr(args(1))
                    Dim split As String() = time.Split(Convert.ToChar(ControlChars.Lf))
                    Dim [default] As String = split(split.Length - 2)
                    Dim returnValueBuf As DateTime = DateTime.MinValue
                    ' Both TryParse and Parse use the current culture, so the value is only stored
                    ' when the line parses as a time or date.
                    If DateTime.TryParse([default], returnValueBuf) Then
                        Dim dateValue As DateTime = DateTime.Parse(split(split.Length - 2))
                        server.ProhibitedTime(1) = dateValue.ToString("HH:mm")
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Analyzes the address infomation.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("ifcfg-eth0")> _
        Private Sub AnalyzeAddressInfomation(ByVal args As Object())
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim file As FtpFile = DirectCast(args(1), FtpFile)
            Dim split As String() = New String() {}
            Using streamer As New StreamReader(file.LocalFileName)
                Dim content As String = streamer.ReadToEnd
                split = content.Split(Convert.ToChar(ControlChars.Lf))
            End Using
            For Each line As String In split
                If line.Trim.StartsWith("NETMASK", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim value As String() = line.Split(Convert.ToChar("="))
                    server.Netmask = value(value.Length - 1).Trim
                ElseIf line.Trim.StartsWith("GATEWAY", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim value As String() = line.Split(Convert.ToChar("="))
                    server.Gateway = value(value.Length - 1).Trim
                End If
            Next

            ' Runs after the reader is closed, so the file is no longer held open when it is
            ' deleted.
            System.IO.File.Delete(file.LocalFileName)
        End Sub

        ''' <summary>
        ''' Analyzes the prohibited time.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("prohibited_time")> _
        Private Sub AnalyzeProhibitedTime(ByVal args As Object())
            ' Reads the XML in args(1) into a DataSet and fills ProhibitedTime(2) to
            ' ProhibitedTime(4) from the "init-param" rows, where column 0 is the name and column
            ' 1 the value. The local file is deleted afterwards.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim file As FtpFile = DirectCast(args(1), FtpFile)
            Dim destination As Byte() = New Byte() {}
            Using streamer As New StreamReader(file.LocalFileName)
                Dim read_query As String = streamer.ReadToEnd
                Dim _para As String = "<(!DOCTYPE)\b[^>]*>"
                Dim regex = New Regex(_para)

                ' Any DOCTYPE declaration is removed before parsing, and the text is turned back
                ' into bytes with the encoding the reader detected, so ReadXml receives the same
                ' document without it.
                destination = streamer.CurrentEncoding.GetBytes(System.Text.RegularExpressions.Regex.Replace(read_query, _para, ""))
            End Using
            Dim source As New DataSet()
            Using ms As New MemoryStream
                ms.Write(destination, 0, destination.Length)
                ms.Seek(0, SeekOrigin.Begin)
                source.ReadXml(ms)
            End Using

            Dim table As DataTable = source.Tables("init-param")
            If Not table Is Nothing Then
                Dim useProhibitedTime As Boolean = False
                ' Slots 2 to 4 start as ":" so that the hour is prepended and the minute appended
                ' in whatever order the rows arrive: hour "2" and minute "5" give "2:5". Slots 0
                ' and 1 are never used.
                Dim timeValues As String() = {"", "", ":", ":", ":"}
                For Each row As DataRow In table.Rows
                    If row.ItemArray.Length >= 2 Then
                        Select Case CStr(row(0))
                            Case "enableBackUpDataBase"
                                Boolean.TryParse(row(1).ToString, useProhibitedTime)
                            Case "startBackupDBHour"
                                timeValues(2) = row(1).ToString + timeValues(2)
                            Case "startBackupDBMinute"
                                timeValues(2) += row(1).ToString
                            Case "startCFRamHour"
                                timeValues(3) = row(1).ToString + timeValues(3)
                            Case "startCFRamMinute"
                                timeValues(3) += row(1).ToString
                            Case "startCopyLogFileHour"
                                timeValues(4) = row(1).ToString + timeValues(4)
                            Case "startCopyLogFileMinute"
                                timeValues(4) += row(1).ToString
                        End Select
                    End If
                Next
                ' Unless enableBackUpDataBase parses as true, the backup slot is emptied, which
                ' fails to parse below and leaves ProhibitedTime(2) unchanged.
                If Not useProhibitedTime Then
                    timeValues(2) = String.Empty
                End If
                ' Only slots that DateTime.TryParse accepts are stored, normalised to "HH:mm", so
                ' "2:5" becomes "02:05"; a slot left at ":" writes nothing.
                For get_i As Integer = 2 To timeValues.Length - 1
                    Dim stringValue As String = timeValues(get_i)
                    Dim returnValueBuf As DateTime = DateTime.MinValue
                    If DateTime.TryParse(stringValue, returnValueBuf) Then
                        Dim time As DateTime = DateTime.Parse(timeValues(get_i))
                        server.ProhibitedTime(get_i) = time.ToString("HH:mm")
                    End If
                Next
            End If
            System.IO.File.Delete(file.LocalFileName)
        End Sub

        ''' <summary>
        ''' Analyzes the serial no.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("analyze_serial_no")> _
        Private Sub AnalyzeSerialNo(ByVal args As Object())
            ' args(3) is a "/"-separated version path whose elements 1 and 2 name a directory and
            ' a subfolder suffix. args(5) and args(6) locate the remote numbered file, and
            ' server.State(0) must be a Boolean. The script fails with a ScriptException when the
            ' remote number is below the highest serial found, when the local and remote numbers
            ' differ while overwriting is allowed, or when the local number is lower. With serials
            ' up to 7, remote 7, local 8 and no overwrite, every check passes.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)

            Dim targetVersionCheck As String = CStr(args(3))
            ' A value of "/V1/X" splits into "", "V1" and "X", so element 1 is "V1" and element 2
            ' is "X".
            Dim targetServerVersion As String() = targetVersionCheck.Split(Convert.ToChar("/"))
            Dim remoteDirectory As String = CStr(args(4))
            Dim currentNum As Integer = 0
            Dim maxNo As Integer = 0
            Dim serverNo As Integer = 0
            ' SUTEC7 servers change into the directory before listing; other types list by path.
            If server.SystemType = SystemTypes.SUTEC7 Then
                ftp.SetDirectory(targetServerVersion(1))
            End If
            Dim isDirectoryExists As Boolean = False
            Dim listing As Listing = ftp.List(remoteDirectory, targetServerVersion(1), False)
            For Each item As ListEntry In listing
                ' The first entry whose name ends with the suffix, ignoring case, counts as the
                ' existing subfolder.
                If item.Name.EndsWith(targetServerVersion(2), StringComparison.InvariantCultureIgnoreCase) Then
                    isDirectoryExists = True
                    Exit For
                End If
            Next
            If isDirectoryExists Then

                If server.SystemType = SystemTypes.SUTEC7 Then
                    ftp.SetDirectory(String.Format("/{0}/{1}", targetServerVersion(1), targetServerVersion(2)))
                End If
                Dim serverSerial As Listing = ftp.List(remoteDirectory, String.Format("/{0}/{1}", targetServerVersion(1), targetServerVersion(2)), False)
                For Each item As ListEntry In serverSerial
                    Dim numString As String = StringUtils.GetSerialString(item.Name)
                    Dim num As Integer = 0
                    ' Names that do not yield an integer leave num at 0, and maxNo starts at 0, so
                    ' unparsable or negative serials never raise the maximum.
                    Integer.TryParse(numString, num)
                    If maxNo < num Then
                        maxNo = num
                    End If
                Next
            End If

            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim def As New DefNoManager
            ' The DefNoManager template comes from SystemModelDefault, so the "SystemDefault"
            ' parameter must be set.
            def.Load([default].GetTemplateFullPath)
            Using ms As New MemoryStream
                Dim file As FtpFile = ftp.[Get](String.Format("{0}/{1}", args(5), args(6)), ms)
                ms.Seek(0, SeekOrigin.Begin)
                Dim entities As DefNoCollection = def.Read(ms)
                ' An empty remote file leaves serverNo at 0.
                If entities.Count <> 0 Then
                    serverNo = entities.Item(0).No
                End If
            End Using
            If serverNo < maxNo Then
                Throw New ScriptException(script)
            End If
            ' The local number is read from the file named by the "DefNo" setting in
            ' WorkDirectory; FileMode.Open throws if it is missing.
            Dim fullName As String = System.IO.Path.Combine(WorkDirectory, AppUtils.GetAppSetting("DefNo"))
            Using fs = New FileStream(fullName, FileMode.Open, FileAccess.Read)
                Dim entities As DefNoCollection = def.Read(fs)
                If entities.Count <> 0 Then
                    currentNum = entities.Item(0).No
                End If
            End Using

            ' server.State is shared with AddSerialNo and UploadSettingHistory, which read the
            ' same Boolean at index 0.
            Dim information As Object() = DirectCast(server.State, Object())
            Dim allowOverwrite As Boolean = DirectCast(information(0), Boolean)
            If currentNum <> serverNo Then
                If allowOverwrite = True Then
                    Throw New ScriptException(script)
                End If
            End If

            If currentNum < serverNo Then
                Throw New ScriptException(script)
            End If
        End Sub

        ''' <summary>
        ''' Adds the serial no.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("add_serial_no")> _
        Private Sub AddSerialNo(ByVal args As Object())
            ' Only acts when SystemModelDefault.AllowSelectingOverwrite is set. It reads
            ' server.State as (0) allow-overwrite flag, (1) setting file path and (3) information
            ' text, and writes the resulting number to index 2 for UploadSettingHistory. The new
            ' list comes from the remote file in args(5)/args(6) and replaces the local DefNo
            ' file, whose previous copy is kept with a ".$$$" extension.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            If Not [default].AllowSelectingOverwrite Then
                Return
            End If

            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remoteDirectory As String = CStr(args(3))
            Dim remoteName As String = CStr(args(4))
            Dim information As Object() = DirectCast(server.State, Object())
            Dim allowOverwrite As Boolean = DirectCast(information(0), Boolean)
            Dim informationCellValue As String = Convert.ToString(information(3))
            Dim def As New DefNoManager
            def.Load([default].GetTemplateFullPath)
            Dim entities1 As DefNoCollection = Nothing
            Using ms As New MemoryStream
                Dim file As FtpFile = ftp.Get(String.Format("{0}/{1}", args(5), args(6)), ms)
                ms.Seek(0, SeekOrigin.Begin)
                entities1 = def.Read(ms)
                ' A placeholder entry numbered 0 guarantees a first element, so the numbering
                ' below and the information update always have an entry to work on.
                If entities1.Count = 0 Then
                    entities1.Add(New DefNoEntity(0, String.Empty))
                End If
                If allowOverwrite = False Then
                    Dim newEntity As New DefNoEntity
                    ' Without overwrite, a new entry numbered one above the current top is
                    ' inserted first: 42 gives 43, while 99 gives 100 and wraps to 0.
                    newEntity.No = entities1(0).No + 1
                    If newEntity.No > 99 Then
                        newEntity.No = 0
                    End If
                    entities1.Insert(0, newEntity)
                End If
                ' With overwrite the existing top entry keeps its number and only its information
                ' text is replaced.
                entities1(0).Information = informationCellValue
            End Using
            Dim dir As String = Me.WorkDirectory
            Dim fileName As String = AppUtils.GetAppSetting("DefNo")
            Dim fullName As String = System.IO.Path.Combine(dir, fileName)
            ' The backup name swaps the extension for ".$$$", so "list.dat" gives "list.$$$".
            Dim backupName As String = System.IO.Path.Combine(dir, fileName.Replace(System.IO.Path.GetExtension(fileName), ".$$$"))
            ' The copy overwrites an earlier backup and throws if the local DefNo file does not
            ' exist, so that file must already be present.
            File.Copy(fullName, backupName, True)
            def.Write(fullName, entities1)
            Dim no As Integer = entities1(0).No
            information(2) = no
            Dim settingFile As String = Convert.ToString(information(1))
            ' The Outline of the setting file is only updated when the path in State(1) points to
            ' an existing file.
            If File.Exists(settingFile) Then
                Dim manager As New SettingManager
                Dim setting As Settings = manager.Read(settingFile)
                setting.Outline = informationCellValue
                manager.Write(settingFile, setting)
            End If

        End Sub
        ''' <summary>
        ''' 設定ファイルをファイルサーバに登録します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_setting")> _
        Private Sub UploadSettingFile(ByVal args As Object())
            ' args(3) is the remote directory and args(4) the definition for
            ' ManufactureManager.Load. Each file returned by Upload is put to
            ' "<remotePath>/<name>", with a progress event before and an execution notice after
            ' each transfer, and a final empty progress event.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim definitionName As String = CStr(args(4))

            Dim manager As New ManufactureManager
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(definitionName)
            Dim files As ArchiveFileCollection = manager.Upload(remotePath)
            For Each file As ArchiveFileEntry In files
                OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(file.FullName))
                Dim file1 As FtpFile = ftp.Put(file.FullName, String.Format("{0}/{1}", remotePath, file.Name))
                OnActionExecution(server, New ActionEntity With {
                                  .Request = file1.RemoteFileName
                                  }, Nothing)
            Next
            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub

        ''' <summary>
        ''' 設定ファイルをデフォルト版数のものだけをファイルサーバに登録します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_setting_checkdefault")> _
        Private Sub UploadSettingFileWithCheckDefaultSetting(ByVal args As Object())
            ' Uploads like UploadSettingFile only when the SystemModelDefault property named in
            ' args(5) exists and its text equals args(6) exactly; a missing property or a
            ' different value uploads nothing.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim definitionName As String = CStr(args(4))
            Dim defaultPropertyName As String = CStr(args(5))
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim compareObject As Object = ReflectionUtils.GetPropertyValue(defaultPropertyName, [default])
            Dim compareDefault As String = CStr(args(6))
            If compareObject IsNot Nothing AndAlso compareDefault.Equals(compareObject.ToString) Then
                Dim manager As New ManufactureManager
                manager.WorkDirectory = Me.WorkDirectory
                manager.Load(definitionName)
                Dim files As ArchiveFileCollection = manager.Upload(remotePath)
                For Each file As ArchiveFileEntry In files
                    OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(file.FullName))
                    Dim file1 As FtpFile = ftp.Put(file.FullName, String.Format("{0}/{1}", remotePath, file.Name))
                    OnActionExecution(server, New ActionEntity With {
                                      .Request = file1.RemoteFileName
                                      }, Nothing)
                Next
                OnProcessStateChange(ProcessState.Maximum, String.Empty)
            End If
        End Sub

        ''' <summary>
        ''' 設定ファイルをファイルサーバに登録します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_setting_checksetting")> _
        Private Sub UploadSettingFileWithCheckSettingFile(ByVal args As Object())
            ' args(5) chooses where the property named in args(6) is read: "System" uses the
            ' setting file's SystemSetting, "Server" the server setting derived from it, and
            ' "SystemDefault" the SystemModelDefault parameter. Any other type leaves
            ' compareObject Nothing and nothing is uploaded. args(7) is the expected value and
            ' args(8) the overwrite mode.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim definitionName As String = CStr(args(4))
            Dim settingFile As String = server.GetParameter("SettingFilePath").ToString
            Dim manager As New SettingManager
            ' The setting file is read before the type is known, so this read also happens for the
            ' "SystemDefault" type, which does not use the result.
            Dim setting As Settings = manager.Read(settingFile)
            Dim defaultPropertyName As String = CStr(args(6))
            Dim defaultType As String = CStr(args(5))
            Dim compareObject As Object = Nothing
            Select Case True
                Case "System".Equals(defaultType, StringComparison.OrdinalIgnoreCase)
                    If setting Is Nothing Then
                        'Settingファイルはない場合、処理を行いません。
                        Return
                    End If
                    compareObject = ReflectionUtils.GetPropertyValue(defaultPropertyName, setting.SystemSetting)
                Case "Server".Equals(defaultType, StringComparison.OrdinalIgnoreCase)
                    If setting Is Nothing Then
                        'Settingファイルはない場合、処理を行いません。
                        Return
                    End If
                    Dim server_Setting As ServerSetting = SettingUtility.GetServerSetting(setting)
                    compareObject = ReflectionUtils.GetPropertyValue(defaultPropertyName, server_Setting)
                Case "SystemDefault".Equals(defaultType, StringComparison.OrdinalIgnoreCase)
                    compareObject = ReflectionUtils.GetPropertyValue(defaultPropertyName, server.GetParameter("SystemDefault"))
            End Select
            Dim compareDefault As String = CStr(args(7))
            If compareObject IsNot Nothing Then
                If Not compareDefault.Equals(compareObject.ToString, StringComparison.Ordinal) Then
                    Return
                End If
                Dim checkVersionDefault As String = CStr(args(8))
                ' args(8) equal to "None" passes False as UploadFilesCommon's isOverwrite, so
                ' remote files that already exist are skipped; any other value overwrites them.
                Dim insertEmptyDefFolder As Boolean = Not "None".Equals(checkVersionDefault, StringComparison.OrdinalIgnoreCase)
                Me.UploadFilesCommon(server, ftp, remotePath, definitionName, insertEmptyDefFolder)
            End If
        End Sub


        <InvokeAttribute("upload_machine_json")>
        Private Sub UploadMachineJsonFile(ByVal args As Object())
            ' Runs only when args(4) is "System" and the SystemSetting property named in args(5)
            ' has the text in args(6). The remote JSON named in args(7) is fetched into a
            ' temporary file in WorkDirectory, merged by JsonFileManager into
            ' "<WorkDirectory>\<args(7)>" and uploaded back to the same remote name.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim settingFile As String = server.GetParameter("SettingFilePath").ToString
            Dim manager As New SettingManager
            Dim setting As Settings = manager.Read(settingFile)
            If setting Is Nothing Then
                Return
            End If
            Dim systemDefaultPropertyName As String = CStr(args(5))
            Dim systemDefaultType As String = CStr(args(4))
            Dim compareObject As Object = Nothing
            If "System".Equals(systemDefaultType, StringComparison.OrdinalIgnoreCase) Then
                compareObject = ReflectionUtils.GetPropertyValue(systemDefaultPropertyName, setting.SystemSetting)
            End If

            Dim compareDefault As String = CStr(args(6))
            If compareObject IsNot Nothing Then
                If Not compareDefault.Equals(compareObject.ToString, StringComparison.Ordinal) Then
                    Return
                End If


                Dim fileName As String
                Dim tempName As String
                Dim remoteName As String
                Dim tempPath As String
                Dim [default] As SystemModelDefault
                Dim jsonManager As JsonFileManager

                fileName = CStr(args(7))
                tempName = "temp.json"
                remoteName = String.Format("{0}/{1}", remotePath, fileName)
                tempPath = IO.Path.Combine(Me.WorkDirectory, tempName)
                [default] = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
                jsonManager = New JsonFileManager
                jsonManager.Load([default].GetTemplateFullPath())

                Try
                    ' File.Delete does not throw for a missing file; clearing first keeps a stale
                    ' temporary copy from being merged when the remote file does not exist.
                    File.Delete(tempPath)
                    ftp.[Get](remoteName, tempPath)
                Catch ex As PSC.Framework.Net.ProtocolException
                    ' A "550" FTP reply means there is no remote file yet, and the merge goes
                    ' ahead without it.
                    If Not ex.Message.StartsWith("550", StringComparison.OrdinalIgnoreCase) Then
                        Throw New PSC.Framework.Net.Scripts.ScriptException(script, ex)
                    End If
                Catch ex As Exception
                    ' SFTP clients may raise SftpException directly or wrap it, so both the
                    ' exception and its InnerException are checked. Only a "No such file ("
                    ' message is treated as a missing file; everything else becomes a
                    ' ScriptException.
                    Dim sftpEx As SftpException = Nothing
                    Select Case True
                        Case TypeOf ex Is SftpException
                            sftpEx = TryCast(ex, SftpException)
                        Case TypeOf ex.InnerException Is SftpException
                            sftpEx = TryCast(ex.InnerException, SftpException)
                    End Select

                    If sftpEx Is Nothing Then
                        Throw New PSC.Framework.Net.Scripts.ScriptException(script, ex)
                    End If

                    If Not sftpEx.Message.StartsWith("No such file (", StringComparison.OrdinalIgnoreCase) Then
                        Throw New PSC.Framework.Net.Scripts.ScriptException(script, sftpEx)
                    End If
                Finally
                    ' The Finally block runs on every path, so the merge also runs before a
                    ' ScriptException propagates, and the temporary file is always removed.
                    jsonManager.OutputMergeMachineJson(WorkDirectory, fileName, tempName)
                    File.Delete(tempPath)
                End Try

                OnProcessStateChange(ProcessState.Maximum, fileName)
                Dim file1 As FtpFile = ftp.Put(IO.Path.Combine(Me.WorkDirectory, fileName), remoteName)
                Dim aAct As New PSC.Framework.Net.Scripts.ActionEntity With {
                    .Request = file1.RemoteFileName
                }
                OnActionExecution(server, aAct, Nothing)
                OnProcessStateChange(ProcessState.Maximum, String.Empty)
            End If
        End Sub

        ''' <summary>
        ''' 'TCS用設定ファイルフォルダをファイルサーバに登録します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_tcs_setting")> _
        Private Sub UploadTcsSettingFile(ByVal args As Object())
            ' args(3) is the directory checked on the server, args(4) a ";"-separated list of
            ' upload paths and args(5) the definition. Every listed entry is compared with every
            ' path, and the last path starting with an entry name, ignoring case, wins: entry
            ' "TCS1" and list "TCS1/conf;TCS2/conf" give "TCS1/conf". With no match the path stays
            ' empty.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            'TCSデータセット確認パス
            Dim checkPath As String = CStr(args(3))
            'アップロードする情報
            Dim definitionInfo As String() = CStr(args(4)).Split(Convert.ToChar(";"))
            'アップロード対象ファイル情報セット対象パス
            Dim uploadFileDefinitionName As String = CStr(args(5))
            'ファイル情報格納対象パス
            Dim uploadFilePath As String = String.Empty
            Dim list As Listing = ftp.List("*", checkPath, True)
            For Each item As ListEntry In list
                For Each defInfo In definitionInfo
                    If defInfo.StartsWith(item.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        uploadFilePath = defInfo
                    End If
                Next
            Next
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(uploadFileDefinitionName)
            Dim files As ArchiveFileCollection = manager.Upload(uploadFilePath)
            ' The target path is created level by level before any file is put, so missing parent
            ' folders do not make the uploads fail.
            FtpClientHelper.MakeDirectoryRecursively(ftp, uploadFilePath)
            For Each file As ArchiveFileEntry In files
                OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(file.FullName))
                Dim FtpFile As FtpFile = ftp.Put(file.FullName, String.Format("{0}/{1}", uploadFilePath, file.Name))
                OnActionExecution(server, New ActionEntity With {
                                  .Request = FtpFile.RemoteFileName
                                  }, Nothing)
            Next
            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub
        ''' <summary>
        ''' 'TCS CT用設定ファイルフォルダをファイルサーバに登録します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_tcs_ct_setting")> _
        Private Sub UploadTcsCtSettingFile(ByVal args As Object())
            ' args(3) is the remote directory and args(4) a ";"-separated list of definition names
            ' indexed by SystemModelDefault.Update: Update 2 with "a;;c" loads "c". A list shorter
            ' than Update + 1 throws, and an empty slot, such as Update 1 in that example, uploads
            ' nothing.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            'アップロードする情報
            Dim uploadFilePath As String = CStr(args(3))
            'アップロードする本体(データ定義)情報
            Dim startUpDefinitionInfo As String() = CStr(args(4)).Split(Convert.ToChar(";"))
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            If startUpDefinitionInfo.Length < [default].Update + 1 Then
                Throw New InvalidOperationException("更新番号に対するマッピング情報が設定されていません。")
            End If
            Dim versionInfo As String = startUpDefinitionInfo(([default].Update))
            If String.IsNullOrEmpty(versionInfo) Then
                Return
            End If
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(versionInfo)
            Dim files As ArchiveFileCollection = manager.Upload(uploadFilePath)
            FtpClientHelper.MakeDirectoryRecursively(ftp, uploadFilePath)
            For Each file As ArchiveFileEntry In files
                OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(file.FullName))
                Dim FtpFile As FtpFile = ftp.Put(file.FullName, String.Format("{0}/{1}", uploadFilePath, file.Name))
                OnActionExecution(server, New ActionEntity With {
                                  .Request = FtpFile.RemoteFileName
                                  }, Nothing)
            Next
            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub
        ''' <summary>
        ''' TCSの追加ファイルを格納する
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_tcs_ct_additional")> _
        Private Sub UploadTcsCtAdditionalFiles(ByVal args As Object())
            ' The "AdditionalFiles" parameter must hold a List of FileInfo. Only files that have a
            ' mapping in the definition named by args(4) are uploaded to args(3) under their own
            ' file names.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim dataDefinitionName As String = CStr(args(4))
            Dim addFileList As List(Of IO.FileInfo) = DirectCast(server.GetParameter("AdditionalFiles"), List(Of IO.FileInfo))
            'TCSの追加ファイル中でN系のファイルに対象外定義を適用させない
            'TSCのファイル名がN系の時、S系も無効のためここでTCS追加ファイル全てに対してN系判定をする
            Dim uploadFiles As New List(Of IO.FileInfo)
            ' GetMappingCollection returns Nothing for an unknown identifier, so args(4) must name
            ' an existing definition before GetFileMapping is called on the result.
            Dim mapCollection As FileMappingCollection = GetMappingCollection(dataDefinitionName)
            Dim files As New List(Of FtpFile)
            For Each file In addFileList
                Dim mapItem As FileMappingEntity = mapCollection.GetFileMapping(file.FullName)
                'TCS関連の場合のみアップロード
                If mapItem IsNot Nothing Then
                    uploadFiles.Add(file)
                End If
            Next
            Me.UploadAdditionalFiles(server, ftp, remotePath, uploadFiles)
            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub

        ''' <summary>
        ''' Uploads the BAC setting file.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("upload_bac_setting")> _
        Private Sub UploadBacSettingFile(ByVal args As Object())
            ' Uploads the definition's files through UploadMultiFile, then the extra files found
            ' in server.State(0). Here that slot must hold a List of FileInfo, unlike the
            ' serial-number handlers, which expect a Boolean there, so the State layout depends on
            ' the script that prepared it.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            Dim remotePath As String = args(3).ToString
            Dim identifier As String = args(4).ToString


            Me.UploadBACnetStandardFiles(server, ftp, remotePath, identifier)

            Dim state As Object() = DirectCast(server.State, Object())
            Dim uploadFiles As List(Of IO.FileInfo) = DirectCast(state(0), List(Of IO.FileInfo))
            Me.UploadAdditionalFiles(server, ftp, remotePath, uploadFiles)

            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub

        ''' <summary>
        ''' Same transfer loop as UploadSettingFile, but the file list comes from UploadMultiFile,
        ''' and no closing progress event is raised; the caller raises it.
        ''' </summary>
        Private Sub UploadBACnetStandardFiles(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal remotePath As String, ByVal identifier As String)
            Dim manager As New ManufactureManager
            manager.WorkDirectory = Me.WorkDirectory

            manager.Load(identifier)
            Dim files As ArchiveFileCollection = manager.UploadMultiFile(remotePath)
            For Each file As ArchiveFileEntry In files
                OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(file.FullName))
                Dim file1 As FtpFile = ftp.Put(file.FullName, String.Format("{0}/{1}", remotePath, file.Name))
                OnActionExecution(server, New ActionEntity With {
                                  .Request = file1.RemoteFileName
                                  }, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Each file keeps its local name under remotePath. No remote directory is created here, so
        ''' remotePath must already exist.
        ''' </summary>
        Private Sub UploadAdditionalFiles(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal remotePath As String, ByVal addFileList As List(Of IO.FileInfo))
            For Each item As IO.FileInfo In addFileList
                OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(item.FullName))
                Dim file1 As FtpFile = ftp.Put(item.FullName, String.Format("{0}/{1}", remotePath, Path.GetFileName(item.FullName)))
                OnActionExecution(server, New ActionEntity With {
                                  .Request = file1.RemoteFileName
                                  }, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' 過去の設定ファイルをファイルサーバに保存します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_setting_history")> _
        Private Sub UploadSettingHistory(ByVal args As Object())
            ' Runs only when SystemModelDefault.AllowSelectingOverwrite is set and State(0) is
            ' False, that is, when AddSerialNo created a new number. args(3) is "zip/password",
            ' args(4) the definition for Load and args(5) a format string whose {0} receives
            ' State(2): "hist/{0}" with 43 gives "hist/43". The restored entries are uploaded
            ' there.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            If Not [default].AllowSelectingOverwrite Then
                Return
            End If

            Dim state As Object() = DirectCast(server.State, Object())
            Dim allowOverwrite As Boolean = DirectCast(state(0), Boolean)
            If allowOverwrite Then
                Return
            End If
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim dir As String = Me.WorkDirectory
            Dim zipName As String
            zipName = CStr(args(3)).Split(Convert.ToChar("/"))(0)
            Dim passName As String
            passName = CStr(args(3)).Split(Convert.ToChar("/"))(1)
            Dim remotePath As String = CStr(args(4))
            Dim restore As String = CStr(args(5))
            ' The literal "restore" (any case) reuses the zip and folder from _recentFileName; any
            ' other name gets ".zip" appended and is looked up in WorkDirectory.
            If String.Equals(zipName, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                zipName = System.IO.Path.GetFileName(Me._recentFileName)
                dir = System.IO.Path.GetDirectoryName(Me._recentFileName)
            Else
                zipName = zipName + ".zip"
            End If

            Dim number As Integer = Convert.ToInt32(state(2))
            restore = String.Format(restore, number)
            FtpClientHelper.MakeDirectoryRecursively(ftp, restore)

            Dim manager As New ManufactureManager
            manager.WorkDirectory = dir
            manager.ZipFileName = zipName
            manager.Password = passName
            manager.Server = server
            manager.Load(remotePath)
            Dim files As ArchiveFileCollection = manager.Restore()
            For Each file As ArchiveFileEntry In files
                Dim remoteName As String = restore & "/" & file.Name
                ' Files are uploaded from the entry streams that Restore returned, while the
                ' notice reports the entry's FullName.
                ftp.Put(file.Stream, remoteName)
                Dim action As New ActionEntity
                action.Request = file.FullName
                OnActionExecution(server, action, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' ファイルサーバに設定ファイルのデータファイルを保存します。
        ''' </summary>
        ''' <param name="args">引数パラメータオブジェクト配列</param>
        <InvokeAttribute("upload_setting_datafile")> _
        Private Sub UploadSettingDataFile(ByVal args As Object())
            ' Uploads the local setting file under a name made of the current local time in
            ' "yyyyMMddHHmmss" plus the file's extension, the 14-digit form that ExtractDateTime
            ' parses back. A missing local file returns before any progress event.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)

            Dim remotePath As String = args(3).ToString
            Dim settingFile As String = server.GetParameter("SettingFilePath").ToString
            If Not File.Exists(settingFile) Then
                Return
            End If
            Dim remoteName As String = DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) & Path.GetExtension(settingFile)
            OnProcessStateChange(ProcessState.Maximum, remoteName)
            Dim uploaded As FtpFile = ftp.Put(settingFile, String.Format("{0}/{1}", remotePath, remoteName))
            OnActionExecution(server, New ActionEntity With {
                              .Request = uploaded.RemoteFileName
                              }, Nothing)
            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub

        ''' <summary>
        ''' Shared upload loop used by UploadSettingFileWithCheckSettingFile. With isOverwrite False
        ''' each target is first probed by a full download into memory: success reports "-&gt;
        ''' Skipped" and moves on, and a "550" reply lets the upload proceed. Other protocol errors
        ''' are rethrown.
        ''' </summary>
        Private Sub UploadFilesCommon(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal remotePath As String, ByVal identifier As String, Optional isOverwrite As Boolean = True)
            Dim manager As New ManufactureManager
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(identifier)
            Dim files As ArchiveFileCollection = manager.Upload(remotePath)
            For Each file As ArchiveFileEntry In files
                OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(file.FullName))
                Dim destName As String = String.Format("{0}/{1}", remotePath, file.Name)
                If Not isOverwrite Then
                    Try
                        ftp.Get(destName, New MemoryStream)
                        OnActionExecution(server, New ActionEntity With {
                                          .Request = destName & " -> Skipped"
                                          }, Nothing)
                        Continue For
                    Catch ex As PSC.Framework.Net.ProtocolException
                        If Not ex.Message.StartsWith("550", StringComparison.OrdinalIgnoreCase) Then
                            Throw
                        End If
                    End Try
                End If
                Dim file1 As FtpFile = ftp.Put(file.FullName, destName)
                OnActionExecution(server, New ActionEntity With {
                                  .Request = file1.RemoteFileName
                                  }, Nothing)
            Next
            OnProcessStateChange(ProcessState.Maximum, String.Empty)
        End Sub

#Region "Restore"
        ''' <summary>
        ''' Restores the zip manufacture.
        ''' </summary>
        ''' <param name="args">もとに戻すための復元情報オブジェクトです。</param>
        <InvokeAttribute("restore_zip_manufacture")> _
        Private Sub RestoreZipManufacture(ByVal args As Object())
            ' Same argument layout and zip naming as BackupManufacture, except that args(3) must
            ' be a CBool-convertible value, because "?AVOIDANCE" is not recognised here. Both
            ' Backup overloads receive False. The zip path goes to _recentFileName, so
            ' ExtractFiles or CheckExists can follow.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim zip As String = String.Format("{0}.zip", DateTime.Now.ToString(CStr(args(1)).Split(Convert.ToChar("/"))(0)))
            Dim pass As String = CStr(args(1)).Split(Convert.ToChar("/"))(1)
            Dim createdDefinitionName As String = CStr(args(2))
            Dim list As New List(Of FtpFile)
            For Each item As Object In args
                If TypeOf (item) Is FtpFile() Then
                    list.AddRange(DirectCast(item, FtpFile()))
                End If
            Next
            Dim manager As New ManufactureManager
            manager.WorkDirectory = Me.WorkDirectory
            manager.ZipFileName = zip
            manager.Password = pass
            manager.Server = server
            manager.Load(createdDefinitionName)

            'アップデート時はデータ類にも変更が発生するため保存先を別領域に
            If CBool(args(3)) Then
                Dim sb As New StringBuilder
                sb.AppendFormat("{0}\backup\", AppUtils.GetAllUsersAppDataPath)
                sb.Append(server.Name)
                sb.Append("\")
                sb.Append(DateTime.Now.ToString("yyyyMMddHHmmss"))

                manager.WorkDirectory = sb.ToString

                If Not Directory.Exists(manager.WorkDirectory) Then
                    Directory.CreateDirectory(manager.WorkDirectory)
                End If

            End If

            If list.Count = 0 Then
                manager.Backup(False)
            Else
                manager.Backup(list.ToArray, False)
            End If
            Me._recentFileName = Path.Combine(manager.WorkDirectory, manager.ZipFileName)
        End Sub

#End Region

        ''' <summary>
        ''' Checks targets the exists.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("check_exists")> _
        Private Sub CheckExists(ByVal args As Object())
            ' Checks the zip recorded in _recentFileName with the password after "/" in args(3)
            ' and the definition in args(4). Each result is reported on its own clone of the
            ' server whose State is that result: status 14 for a Dirty report, otherwise 15 when
            ' its Count is 0 and 16 when not.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)

            Dim pass As String = CStr(args(3)).Split(Convert.ToChar("/"))(1)
            Dim files As ActualFileCollection
            Dim directory As String = CStr(args(4))
            Dim manager As New ManufactureManager
            manager.WorkDirectory = Path.GetDirectoryName(Me._recentFileName)
            manager.ZipFileName = Path.GetFileName(Me._recentFileName)
            manager.Password = pass
            manager.Server = server
            manager.Load(directory)
            files = manager.CheckExists()

            For Each file As ActualFileEntity In files
                Dim information As ServerEntity = server.Clone
                information.State = file
                If file.ReportType = ReportType.Dirty Then
                    OnStatusChanged(14, information, Nothing)
                    Continue For
                End If

                If file.Count = 0 Then
                    OnStatusChanged(15, information, Nothing)
                Else
                    OnStatusChanged(16, information, Nothing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Analyzes the target directory.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("analyze_directory")> _
        Private Sub AnalyzeDirectory(ByVal args As Object())
            ' Lists args(4) with the pattern in args(3), and for each entry fetches every mapping
            ' of definition args(5) whose Path starts with that entry name. The files are passed
            ' to DownloadDirectory with args(6) as its definition. A mapping that matches several
            ' entries is fetched once per match.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim remoteDirectory As String = CStr(args(3))
            Dim remotePath As String = CStr(args(4))
            Dim fileDefinitionName As String = CStr(args(5))
            Dim listing As Listing = ftp.List(remotePath, remoteDirectory, False)
            Dim mapCollection As FileMappingCollection = GetMappingCollection(fileDefinitionName)
            Dim list As New List(Of FtpFile)
            For Each item As ListEntry In listing
                For Each childItem As FileMappingEntity In mapCollection
                    ' Remote "/" separators are converted to the local separator so they can be
                    ' compared with the mapping paths.
                    If Not childItem.Path.StartsWith(item.Name.Replace("/", CStr(Path.DirectorySeparatorChar)), StringComparison.InvariantCultureIgnoreCase) Then
                        Continue For
                    End If
                    Dim actual As FtpFile() = ftp.[Get](childItem.Path, childItem.SearchPattern, False)
                    list.AddRange(actual)
                Next
            Next
            Dim information As New List(Of Object)
            information.Add(server)
            information.Add(args(6))
            information.Add(list.ToArray)
            DownloadDirectory(information.ToArray)
        End Sub

        ''' <summary>
        ''' Downloads the directory.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("download_directory")> _
        Private Sub DownloadDirectory(ByVal args As Object())
            ' args(1) names the mapping definition, and every FtpFile array in args is collected.
            ' Files without a mapping are ignored; mapped files go to WorkDirectory, or to a
            ' subfolder named after the mapping when it has the Deployment flag. Existing files
            ' are replaced.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim settings As String = CStr(args(1))
            Dim list As New List(Of FtpFile)
            For Each item As Object In args
                If TypeOf (item) Is FtpFile() Then
                    list.AddRange(DirectCast(item, FtpFile()))
                End If
            Next
            Dim collection As New ArchiveFileCollection
            collection.AddFtpFiles(list.ToArray)
            Dim fileMappingCollection As FileMappingCollection = GetMappingCollection(settings)
            For Each item As ArchiveFileEntry In collection
                Dim mappingInfo As FileMappingEntity = fileMappingCollection.GetFileMapping(item.FullName)
                If mappingInfo Is Nothing Then
                    Continue For
                End If

                Dim fullName As String = IO.Path.Combine(Me.WorkDirectory, item.Name)
                If (mappingInfo.FileOperation And FileOperationSetting.Deployment) = FileOperationSetting.Deployment Then
                    Dim mappingDirectory As String = IO.Path.Combine(Me.WorkDirectory, mappingInfo.Name)
                    If Not IO.Directory.Exists(mappingDirectory) Then
                        IO.Directory.CreateDirectory(mappingDirectory)
                    End If
                    fullName = IO.Path.Combine(mappingDirectory, item.Name)
                End If
                Using fs As New System.IO.FileStream(fullName, IO.FileMode.Create, IO.FileAccess.Write)
                    ' Each entry's Stream must be a MemoryStream, or the cast throws. It is copied
                    ' in 1 KB chunks and disposed afterwards, so the collection cannot be written
                    ' a second time.
                    Using ms As MemoryStream = DirectCast(item.Stream, MemoryStream)
                        ms.Seek(0, IO.SeekOrigin.Begin)
                        While ms.Length > ms.Position

                            Dim bytes As Byte() = New Byte(1023) {}
                            Dim read As Integer = ms.Read(bytes, 0, bytes.Length)
                            fs.Write(bytes, 0, read)
                        End While
                    End Using
                End Using
            Next
        End Sub

        ''' <summary>
        ''' Downloads the manufacture.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("download_manufacture")> _
        Private Sub DownloadManufacture(ByVal args As Object())
            ' args(1) names the definition and every FtpFile array in args is collected. An empty
            ' list selects the parameterless Convert overload; otherwise only those files are
            ' converted into WorkDirectory.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim definitionName As String = CStr(args(1))
            Dim list As New List(Of FtpFile)
            For Each item As Object In args
                If TypeOf (item) Is FtpFile() Then
                    list.AddRange(DirectCast(item, FtpFile()))
                End If
            Next
            Dim manager As New ManufactureManager
            manager.WorkDirectory = Me.WorkDirectory
            manager.Server = server
            manager.Load(definitionName)
            If list.Count = 0 Then
                manager.Convert()
            Else
                manager.Convert(list.ToArray)
            End If
        End Sub

        <InvokeAttribute("notify")> _
        Private Sub NotifyUploadFile(ByVal args As Object())

            ' Fields come from the action's Request: field 1 is a file name relative to
            ' WorkDirectory or "?TEMPORARY", and field 2 is the remote name. With "?TEMPORARY"
            ' GetTempFileName creates an empty file, so an empty file is uploaded and then
            ' deleted. A missing local file skips the upload, but the closing progress event is
            ' still raised.
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim script As ActionEntity = DirectCast(args(2), ActionEntity)
            'アップロードする情報
            Dim uploadInfo As String() = StringUtils.SplitData(script.Request)
            'ファイル情報格納対象パス
            Dim uploadFilePath As String = String.Empty
            If String.Equals(uploadInfo(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                uploadFilePath = System.IO.Path.GetTempFileName()
            Else
                uploadFilePath = WorkDirectory & "\" & uploadInfo(1)
            End If
            If File.Exists(uploadFilePath) Then
                Try
                    OnProcessStateChange(ProcessState.Maximum, Path.GetFileName(uploadFilePath))
                    Dim ftpFile As FtpFile = ftp.Put(uploadFilePath, uploadInfo(2))
                Finally
                    If String.Equals(uploadInfo(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                        File.Delete(uploadFilePath)
                    End If
                End Try
            End If
            OnProcessStateChange(ProcessState.Maximum, String.Empty)

        End Sub

        <InvokeAttribute("notify_trend_file")> _
        Private Sub NotifyTrendFileOperation(ByVal args As Object())



        End Sub


        ''' <summary>
        ''' Loads the mapping file once per instance and caches it in _organizeCollection, using the
        ''' plain-XML or encrypted scheme that Load uses. It returns the items of the last entry
        ''' whose Identifier matches exactly, ordinal and case-sensitive, or Nothing when none does.
        ''' </summary>
        Private Function GetMappingCollection(ByVal identifier As String) As FileMappingCollection
            If _organizeCollection Is Nothing Then
                ' The path is joined with a literal backslash rather than Path.Combine, so the
                ' "Mapping" setting is always treated as relative to the application folder.
                Dim fileName As String = String.Format("{0}\{1}", AppUtils.GetAppPath, AppUtils.GetAppSetting("Mapping"))
                If fileName.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim serializer As New XmlFileSerializer(Of OrganizeCollection)
                    _organizeCollection = serializer.Deserialize(fileName)
                Else
                    Using fs As New FileStream(fileName, FileMode.Open)
                        Using ms As New MemoryStream
                            Dim buffer As Byte() = New Byte(CInt(fs.Length - 1)) {}
                            fs.Read(buffer, 0, buffer.Length)
                            Dim Decoder As New RijndaelManager
                            Decoder.Decrypt(ms, buffer, "<encryption-key>")
                            Using ms2 As New MemoryStream(ms.ToArray)
                                Dim serializer As New XmlFileSerializer(Of OrganizeCollection)
                                _organizeCollection = serializer.Deserialize(ms2)
                            End Using
                        End Using
                    End Using
                End If
            End If

            Dim collection As FileMappingCollection = Nothing
            For Each item As OrganizeEntity In _organizeCollection.Items
                If String.Equals(item.Identifier, identifier) Then
                    collection = item.Items
                End If
            Next

            Return collection
        End Function
        ''' <summary>
        ''' Cache for GetMappingCollection; Nothing until its first call, then reused by every
        ''' handler of this instance.
        ''' </summary>
        Private _organizeCollection As OrganizeCollection

        ''' <summary>
        ''' Changes the ip address.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("ip_change")>
        Private Sub ChangeIPAddress(ByVal args As Object())
            ' server.Name must be non-null text that IPAddress.TryParse accepts; it is then copied
            ' into Address. TryParse also takes IPv6 and abbreviated IPv4 forms, so "10.1" passes.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            If server.Name Is Nothing Then
                Throw New ArgumentNullException("ServerEntity.Name(NULL)")
            End If
            Dim name As String = server.Name.ToString
            Dim address As IPAddress = Nothing
            If Not IPAddress.TryParse(name, address) Then
                Throw New ArgumentException("ServerEntity.Name(IP)")
            End If
            server.Address = server.Name.ToString
        End Sub

        ''' <summary>
        ''' This task will write json settings file for BACnetAccessAgent.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("write_aac_config")>
        Private Sub WriteAacConfig(ByVal args As Object())
            ' args(1) is split on commas and the pieces are written by AacConfigManager rooted at
            ' WorkDirectory.
            Dim splitter As String = args(1).ToString
            Dim strings As String() = splitter.Split(Convert.ToChar(","))
            Dim manager As New AacConfigManager(WorkDirectory)
            manager.WriteParameter(strings)

        End Sub
        ''' <summary>
        ''' Scripts the sleep.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("script_sleep")> _
        Private Sub ScriptSleep(ByVal args As Object())
            ' args(2) is a number of seconds. Text that is not an integer leaves 0 and returns
            ' immediately, while a negative value makes Thread.Sleep throw.
            Dim sec As Integer = 0
            Integer.TryParse(args(2).ToString, sec)
            Threading.Thread.Sleep(sec * 1000)
        End Sub

        ''' <summary>
        ''' Echoes the check.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("echo_check")> _
        Private Sub CheckEcho(ByVal args As Object())
            ' script.Retry is a time budget in seconds and script.Request the pause between pings
            ' in milliseconds, defaulting to 1000. A Response of "true" waits until the server
            ' answers and "false" waits until it stops answering; any other Response never
            ' succeeds and runs out the budget. Failure throws a ScriptException unless
            ' IgnoreException is set.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim script As ActionEntity = DirectCast(args(1), ActionEntity)
            Dim retry As Integer = script.Retry
            Dim timeCount As Integer = retry
            Dim sleeptime As Integer = 1000
            sleeptime = If(Integer.TryParse(script.Request, sleeptime), sleeptime, 1000)
            Dim ping As Ping = New Ping
            Dim pingResponse As Boolean = False
            Dim echoResponse As Boolean = False
            Dim stopWatch As Diagnostics.Stopwatch = New Diagnostics.Stopwatch
            stopWatch.Reset()
            stopWatch.Start()
            Do
                Try
                    If ping.Send(server.Address).Status = IPStatus.Success Then
                        If script.Response.Equals("true", StringComparison.OrdinalIgnoreCase) Then
                            pingResponse = True
                        End If
                        echoResponse = True
                    Else
                        ' A non-success status is thrown so it takes the same path as a failure
                        ' inside Send itself, where "false" mode counts as satisfied.
                        Throw New Exception
                    End If
                Catch ex As Exception
                    If script.Response.Equals("false", StringComparison.OrdinalIgnoreCase) Then
                        pingResponse = True
                    End If
                    echoResponse = False
                End Try
                ' CInt rounds the elapsed seconds to the nearest even integer on a tie: Retry 10
                ' and 10.6 s elapsed give 10 - 11 = -1, which ends the loop.
                timeCount = retry - CInt(stopWatch.ElapsedMilliseconds / 1000)
                OnActionExecution(server, New ActionEntity With {
                                  .Service = script.Service,
                                  .Request = String.Format("Echo OK:{0} / PingCheck OK:{1} TimeRemain:{2}sec", echoResponse, pingResponse, timeCount)
                                  }, Nothing)
                If Not pingResponse AndAlso timeCount >= 0 Then
                    Threading.Thread.Sleep(sleeptime)
                End If
            Loop While Not pingResponse AndAlso timeCount >= 0
            ' The Ping is disposed only after the loop has ended.
            ping.Dispose()

            If Not pingResponse AndAlso Not script.IgnoreException Then
                Throw New ScriptException(script, New Exception("Ping応答に問題があります."))
            End If
        End Sub
        ''' <summary>
        ''' Truncates the specific data.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("truncate_specific_data")> _
        Private Sub TruncateSpecificData(ByVal args As Object())
            ' Runs only when server.State(1) is True, and takes the Command from args(3). For each
            ' TruncateGroup flag set on the server, the flag's ValueAttribute names a mapping
            ' definition and the device's truncate entry lists ";"-separated remote paths. Files
            ' under those paths whose mapping has the Deletion flag are deleted and reported.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)
            Dim command As Command = DirectCast(args(3), Command)
            Dim state As Object() = DirectCast(server.State, Object())
            If Not DirectCast(state(1), Boolean) Then
                Return
            End If

            Dim device As DeviceEntity = command.GetDevice(server.SystemType, server.ServerType)
            For Each item As TruncateGroup In [Enum].GetValues(GetType(TruncateGroup))
                ' A value counts only when all of its bits are set on the server, and None is
                ' always skipped: with groups A and B set, A and B are processed while C is not.
                If (server.TruncateGroup And item) <> item OrElse item = TruncateGroup.None Then
                    Continue For
                End If
                Dim value As Object = ValueAttribute.GetValueAttribute(item)
                Dim settings As String = value.ToString
                Dim collection As New ArchiveFileCollection
                Dim info As TruncateEntity = device.TruncateCollection.GetEntity(CInt(item))
                For Each name As String In info.Name.Split(Convert.ToChar(";"))
                    collection.AddFtpFiles(ftp.[Get](name, String.Empty, False))
                Next
                For Each file As ArchiveFileEntry In collection
                    Dim mappingInfo As FileMappingEntity = GetMappingCollection(settings).GetFileMapping(file.FullName)
                    If mappingInfo Is Nothing Then
                        Continue For
                    Else
                        If (mappingInfo.FileOperation And FileOperationSetting.Deletion) = FileOperationSetting.Deletion Then
                            ' The local-style directory of the entry is turned back into a remote
                            ' path by replacing separators with "/".
                            ftp.Delete(file.DirectoryName.Replace(CStr(Path.DirectorySeparatorChar), "/"), file.Name)
                            Dim action As New ActionEntity
                            action.Service = Service.TruncateDirectory
                            action.Request = file.Name
                            OnActionExecution(server, action, Nothing)
                        End If
                    End If
                Next
            Next
        End Sub

        <InvokeAttribute("truncate_specific_files")> _
        Private Sub TruncateSpecificDataFiles(ByVal args As Object())
            ' Like TruncateSpecificData, but with no server.State gate, and the Command comes from
            ' _command, so Load must have run. For S50000TUE and SUTEC7 the client changes into
            ' each path before listing it.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)

            Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
            For Each item As TruncateGroup In [Enum].GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And item) <> item OrElse item = TruncateGroup.None Then
                    Continue For
                End If
                Dim value As Object = ValueAttribute.GetValueAttribute(item)
                Dim settings As String = value.ToString
                Dim collection As New ArchiveFileCollection
                Dim info As TruncateEntity = device.TruncateCollection.GetEntity(CInt(item))
                For Each name As String In info.Name.Split(Convert.ToChar(";"))
                    Select Case server.SystemType

                        Case SystemTypes.S50000TUE, SystemTypes.SUTEC7
                            ftp.SetDirectory(name)
                    End Select

                    collection.AddFtpFiles(ftp.[Get](name, String.Empty, False))
                Next
                For Each file As ArchiveFileEntry In collection
                    Dim mappingInfo As FileMappingEntity = GetMappingCollection(settings).GetFileMapping(file.FullName)
                    If mappingInfo Is Nothing Then
                        Continue For
                    Else
                        If (mappingInfo.FileOperation And FileOperationSetting.Deletion) = FileOperationSetting.Deletion Then
                            Dim directory As String = file.DirectoryName.Replace(CStr(Path.DirectorySeparatorChar), "/")
                            Select Case server.SystemType
                                Case SystemTypes.S50000TUE,
                                     SystemTypes.SUTEC7

                                    ' A relative directory such as "data/log" becomes "/data/log",
                                    ' and the client first returns to the root and then enters it,
                                    ' so the delete runs against the absolute location.
                                    If directory.StartsWith("/") = False Then
                                        directory = "/" & directory
                                        ftp.SetDirectory("/")
                                        ftp.SetDirectory(directory)
                                    End If
                            End Select
                            ftp.Delete(directory, file.Name)
                            Dim action As New ActionEntity
                            action.Service = Service.TruncateDirectory
                            action.Request = file.Name
                            OnActionExecution(server, action, Nothing)
                        End If
                    End If
                Next
            Next
        End Sub

        <InvokeAttribute("truncate_specific_common")> _
        Private Sub TruncateSpecificDataCommon(ByVal args As Object())
            ' Same as TruncateSpecificData without the State gate and without directory changes,
            ' using _command, which Load must have filled.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim ftp As IFtpClient = DirectCast(args(1), IFtpClient)

            Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
            For Each item As TruncateGroup In [Enum].GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And item) <> item OrElse item = TruncateGroup.None Then
                    Continue For
                End If
                Dim value As Object = ValueAttribute.GetValueAttribute(item)
                Dim settings As String = value.ToString
                Dim collection As New ArchiveFileCollection
                Dim info As TruncateEntity = device.TruncateCollection.GetEntity(CInt(item))
                For Each name As String In info.Name.Split(Convert.ToChar(";"))
                    collection.AddFtpFiles(ftp.[Get](name, String.Empty, False))
                Next
                For Each file As ArchiveFileEntry In collection
                    Dim mappingInfo As FileMappingEntity = GetMappingCollection(settings).GetFileMapping(file.FullName)
                    If mappingInfo Is Nothing Then
                        Continue For
                    Else
                        If (mappingInfo.FileOperation And FileOperationSetting.Deletion) = FileOperationSetting.Deletion Then
                            ftp.Delete(file.DirectoryName.Replace(CStr(Path.DirectorySeparatorChar), "/"), file.Name)
                            Dim action As New ActionEntity
                            action.Service = Service.TruncateDirectory
                            action.Request = file.Name
                            OnActionExecution(server, action, Nothing)
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Skips the collection download.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("skip_collection_download")> _
        Private Sub SkipCollectionDownload(ByVal args As Object())
            ' args(3) is the index of this action in the collection from args(2), and args(4) an
            ' index into server.State. When that State value is True, the actions after this one
            ' up to the next GroupEnd are neutralised with an empty Identifier and Service.None.
            ' The GroupEnd itself is kept, so from index 4 only 5, 6 and so on before the group
            ' end are cleared.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim script As ActionEntity = DirectCast(args(1), ActionEntity)
            Dim collection As ActionCollection = DirectCast(args(2), ActionCollection)
            Dim number As Integer = CInt(args(3))
            Dim stateIndex As Integer = CInt(args(4))
            Dim information As Object() = DirectCast(server.State, Object())
            ' The length test requires one element beyond stateIndex, so stateIndex 1 needs at
            ' least three State entries.
            If information.Length > stateIndex + 1 Then
                If DirectCast(information(stateIndex), Boolean) Then
                    For i As Integer = number + 1 To collection.Count - 1
                        If collection(i).Block = Block.GroupEnd Then
                            Exit For
                        End If
                        collection(i).Identifier = String.Empty
                        collection(i).Service = Service.None
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads the download file.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("read_download_file")>
        Private Sub ReadDownloadFile(ByVal args As Object())
            ' args(2) selects the reader and args(3) the State index holding a List of
            ' PulseCheckEntity. "WHM_CH" also copies the definition folder whose name is in the
            ' next State slot. Any other identifier does nothing beyond loading the template.
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim script As ActionEntity = DirectCast(args(1), ActionEntity)
            Dim state As Object() = DirectCast(server.State, Object())
            Dim identifier As String = args(2).ToString
            Dim stateindex As Integer = CInt(args(3))
            Dim [default] As SystemModelDefault = DirectCast(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim manager As New DefSettingManager
            manager.Load([default].GetTemplateFullPath)
            Select Case True
                Case identifier.Equals("WHM_CH", StringComparison.OrdinalIgnoreCase)
                    manager.ReadWhmCh(WorkDirectory, DirectCast(state(stateindex), List(Of PulseCheckEntity)))
                    manager.CopyDefDirectory(WorkDirectory, state(stateindex + 1).ToString)
                Case identifier.Equals("WHM_DAILY", StringComparison.OrdinalIgnoreCase)
                    manager.ReadDailyWhm(WorkDirectory, DirectCast(state(stateindex), List(Of PulseCheckEntity)))
            End Select

        End Sub

        ''' <summary>
        ''' Settings the file download.
        ''' </summary>
        ''' <param name="args">The args.</param>
        <InvokeAttribute("settingfile_download")> _
        Private Sub SettingFileDownload(ByVal args As Object())
            ' Writes the mapped FtpFile arrays in args into WorkDirectory, or into a new
            ' "<args(2)>_<timestamp>" folder for Deployment mappings. The newest Recent file is
            ' also copied into that folder, and its name and the folder name are stored as
            ' "SettingFileInfo" and "DefFolderName".
            Dim server As ServerEntity = DirectCast(args(0), ServerEntity)
            Dim settings As String = CStr(args(1))
            Dim defName As String = String.Format("{0}_{1:yyyyMMddHHmmss}", CStr(args(2)), DateTime.Now)
            Dim list As New List(Of FtpFile)
            Dim defDirectory As String = IO.Path.Combine(Me.WorkDirectory, defName)
            If Not IO.Directory.Exists(defDirectory) Then
                IO.Directory.CreateDirectory(defDirectory)
            End If
            For Each item As Object In args
                If TypeOf (item) Is FtpFile() Then
                    list.AddRange(DirectCast(item, FtpFile()))
                End If
            Next
            Dim collection As New ArchiveFileCollection
            collection.AddFtpFiles(list.ToArray)
            Dim fileMappingCollection As FileMappingCollection = GetMappingCollection(settings)
            Dim settingFile As ArchiveFileEntry = Nothing
            For Each item As ArchiveFileEntry In ExtractDownloadEntry(collection, fileMappingCollection)
                ' ExtractDownloadEntry has already dropped unmapped files, so mappingInfo is never
                ' Nothing here.
                Dim mappingInfo As FileMappingEntity = fileMappingCollection.GetFileMapping(item.FullName)
                Dim fullName As String = IO.Path.Combine(Me.WorkDirectory, item.Name)
                If (mappingInfo.FileOperation And FileOperationSetting.Deployment) = FileOperationSetting.Deployment Then
                    fullName = IO.Path.Combine(defDirectory, item.Name)
                End If
                Using fs As New System.IO.FileStream(fullName, IO.FileMode.Create, IO.FileAccess.Write)
                    Using ms As MemoryStream = DirectCast(item.Stream, MemoryStream)
                        ms.Seek(0, IO.SeekOrigin.Begin)
                        While ms.Length > ms.Position

                            Dim bytes As Byte() = New Byte(1023) {}
                            Dim read As Integer = ms.Read(bytes, 0, bytes.Length)
                            fs.Write(bytes, 0, read)
                        End While
                    End Using
                End Using
                ' The copy reads the file from WorkDirectory, where a Recent entry without the
                ' Deployment flag was just written.
                If (mappingInfo.FileOperation And FileOperationSetting.Recent) = FileOperationSetting.Recent Then
                    settingFile = item
                    IO.File.Copy(IO.Path.Combine(Me.WorkDirectory, item.Name),
                                 IO.Path.Combine(defDirectory, item.Name)
                                 )
                End If
            Next
            ' An empty string is stored when no dated Recent file was found.
            server.SetParameter("SettingFileInfo", If(settingFile Is Nothing, String.Empty, settingFile.Name))
            server.SetParameter("DefFolderName", defName)
        End Sub

        ''' <summary>
        ''' Keeps every mapped entry without the Recent flag in its original order. Among Recent
        ''' entries, only those whose base name parses as "yyyyMMddHHmmss" are candidates, and just
        ''' the newest is appended at the end. On equal times the later entry replaces the earlier
        ''' one, because the comparison is strict.
        ''' </summary>
        Private Function ExtractDownloadEntry(ByVal source As ArchiveFileCollection, ByVal fileMappingCollection As FileMappingCollection) As ArchiveFileCollection
            Dim collection As New ArchiveFileCollection
            Dim settingFile As ArchiveFileEntry = Nothing
            For Each item As ArchiveFileEntry In source
                Dim mappingInfo As FileMappingEntity = fileMappingCollection.GetFileMapping(item.FullName)
                If mappingInfo Is Nothing Then
                    Continue For
                End If
                If (mappingInfo.FileOperation And FileOperationSetting.Recent) <> FileOperationSetting.Recent Then
                    collection.Add(item)
                    Continue For
                End If

                If Not ExtractDateTime(item).HasValue Then
                    Continue For
                End If
                If settingFile Is Nothing Then
                    settingFile = item
                    Continue For
                End If
                settingFile = If(ExtractDateTime(settingFile) > ExtractDateTime(item), settingFile, item)
            Next

            If Not settingFile Is Nothing Then
                collection.Add(settingFile)
            End If
            Return collection
        End Function

        ''' <summary>
        ''' Returns the time encoded in a 14-digit base name, the form UploadSettingDataFile gives
        ''' uploaded setting files; any other name gives Nothing, which excludes the entry.
        ''' </summary>
        Private Function ExtractDateTime(ByVal source As ArchiveFileEntry) As Nullable(Of DateTime)
            Dim result As DateTime = DateTime.MinValue
            Dim s As String = Path.GetFileNameWithoutExtension(source.Name)
            If DateTime.TryParseExact(Path.GetFileNameWithoutExtension(source.Name), "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
                Return result
            End If

            Return Nothing
        End Function

#End Region

    End Class

End Namespace
