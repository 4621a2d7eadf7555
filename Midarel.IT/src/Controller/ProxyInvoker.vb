' Runs named script steps against a remote server over FTP: it loads the script definition, reads
' versions from servers and archives, backs up remote files into password-protected zip archives,
' restores them, deletes selected data groups, and measures sizes before transfers. Each step is a
' private method tagged with InvokeAttribute that takes one Object array read by position; slot 0
' is always the ServerEntity, and most steps read an IFtpClient from slot 1 and a script
' ActionEntity from slot 2. Results flow back through the server's parameter bag (keys such as
' "traffic", "size", "UpgradeKeys") and through the inherited OnStatusChanged, OnActionExecution,
' OnActionExecuting and OnProcessStateChange calls. _recentFileName carries the last archive path
' from a backup step to later extract, restore, history and trend steps, so a backup must run
' first in any run that relies on it. Load must run before the truncate and specific-size steps,
' because they read the device table from _command.
Imports System.Globalization
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Threading
Imports System.ComponentModel
Imports PSC.Framework.Collections
Imports PSC.Framework.Net
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.Serialization
Imports PSC.Framework.Security.Cryptography
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Util
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.IT.Connects
Imports Midarel.IT.Entity
Imports Midarel.IT.Manager
Imports Midarel.Manager
Imports Midarel.Net.Scripts
Imports System.Net
Imports PSC.Framework.Attribute
Imports Midarel.Attribute

Namespace Controller
    ''' <summary>
    ''' Gets its event plumbing (OnStatusChanged, OnActionExecution, OnActionExecuting,
    ''' OnProcessStateChange) from AbstractInvoker and keeps its own state in _workDirectory,
    ''' _recentFileName, _path and _command, which every step on the same instance shares.
    ''' </summary>
    Public Class ProxyInvoker
        Inherits Midarel.Controller.AbstractInvoker

        ''' <summary> 軽作業ディレクトリの取得または設定 </summary>
        Public Property WorkDirectory As String
            Get
                ' Reads the backing field _workDirectory, which is declared near the end of the
                ' class; it is the default folder for new backups and the starting folder for
                ' archives resolved by TryGetZipFileName.
                Return _workDirectory
            End Get
            Set(value As String)
                _workDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' Full path of the archive written by the last BackupManufacture call; the "?RECENT"
        ''' destination, the "restore" keyword, ExtractFiles, BackupSettingHistory, BackupTrendData
        ''' and the skip-log pass all read it. It stays Nothing until a backup runs, and
        ''' Path.GetDirectoryName and Path.GetFileName both return Nothing for a Nothing path.
        ''' </summary>
        Private _recentFileName As String

        ''' <summary>
        ''' Location of the script file, fixed once in the constructor and read only by Load.
        ''' </summary>
        Private _path As String
        ''' <summary>
        ''' Script definition filled by Load; the truncate and specific-size steps call GetDevice on
        ''' it, so they need Load to have run first.
        ''' </summary>
        Private _command As Command

        ''' <summary> コンストラクタ </summary>
        Public Sub New()
            ' Path.Combine returns its second argument alone when that argument is rooted, so the
            ' "Script" setting may be either a path relative to the application folder or an
            ' absolute path.
            _path = Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), PSC.Framework.Util.AppUtils.GetAppSetting("Script"))
        End Sub

        ''' <summary>
        ''' Chooses plain or encrypted reading by the file extension. A name ending ".xml" in any
        ''' case is deserialized straight from disk; any other file is read whole, decrypted into a
        ''' memory buffer and then deserialized, so "script.xml" takes the first branch and
        ''' "script.dat" the second.
        ''' </summary>
        Public Overrides Sub Load()
            If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                Dim sdsml As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                _command = sdsml.Deserialize(_path)
                Return
            End If
            ' FileShare.Read lets other readers open the script while it is being loaded.
            Using stream As FileStream = New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using memory As MemoryStream = New MemoryStream()
                    ' New Byte(n - 1) allocates exactly n bytes, so the buffer matches the file
                    ' length; CInt limits the file to the Int32 range.
                    Dim cypher() As Byte = New Byte(CInt(stream.Length - 1)) {}
                    stream.Read(cypher, 0, cypher.Length)
                    Dim crypto As RijndaelManager = New RijndaelManager()
                    ' Decrypt writes the plaintext into memory; ToArray then copies it into a
                    ' fresh stream so the deserializer starts reading at position 0.
                    crypto.Decrypt(memory, cypher, "<SCRIPT_DECRYPTION_KEY>")
                    Using ms As MemoryStream = New MemoryStream(memory.ToArray())
                        Dim sdsml As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                        _command = CType(sdsml.Deserialize(ms), Command)
                    End Using
                End Using
            End Using
        End Sub

        <InvokeAttribute("rom_version")>
        Private Sub AnalyzeRomVersion(ByVal args() As Object)
            ' args(1) is the raw ROM text; it goes unchanged to ServerEntity.SetRomInformation,
            ' and no other slot is read.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim romString As String = CStr(args(1))
            server.SetRomInformation(romString)
        End Sub

        <InvokeAttribute("tcs_version")>
        Private Sub AnalyzeTcsVersion(ByVal args() As Object)
            ' Matches remote names under args(3) against args(4), a ";"-separated list of
            ' "version=fileName" pairs, and puts the version of the last match (in listing order,
            ' then token order) into server.Version. For example, args(4) "A1=x.exe;B2=y.exe" with
            ' y.exe present in the listing sets Version to "B2". Names are compared without regard
            ' to case, and when nothing matches Version keeps its old value.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = CStr(args(3))
            Dim versions As String = CStr(args(4))
            Dim tokens() As String = versions.Split(";"c)
            ' Lists every entry ("*") under the folder in args(3), passing True as the third
            ' argument.
            Dim files As Listing = ftp.List("*", path, True)
            For Each entity As ListEntry In files
                For Each token As String In tokens
                    ' Every token must contain "=", because keypair(1) is read without a length
                    ' check.
                    Dim keypair() As String = token.Split("="c)
                    If String.Equals(entity.Name, keypair(1), StringComparison.InvariantCultureIgnoreCase) Then
                        server.Version = keypair(0)
                    End If
                Next
            Next
        End Sub

        <Midarel.Attribute.InvokeAttribute("tcs_ct_version")>
        Private Sub AnalyzeTcsCtVersion(ByVal args() As Object)
            ' Copies versions that are already in the server's parameter bag into its version
            ' properties. args(3) onward name parameter keys, and each key's "_Release" twin holds
            ' the release date; for example args(3) "SVC" reads parameters "SVC" and
            ' "SVC_Release". Slots 4, 5 and 6 are optional and add the UI, Web and EM versions in
            ' that order; the method stops at the first missing slot.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = args(3).ToString()
            ' The main and UI keys must be present, because ToString is called on whatever
            ' GetParameter returns; the Web and EM keys are checked for Nothing first.
            server.Version = server.GetParameter(String.Format("{0}", path)).ToString()

            Dim release As String = server.GetParameter(String.Format("{0}_Release", path)).ToString()
            ' VB passes the property through a temporary and writes it back, so a release text
            ' that does not parse leaves DateTime.MinValue in server.Release.
            DateTime.TryParse(release, server.Release)
            If args.Length < 5 Then
                Return
            End If
            Dim uipath As String = args(4).ToString()
            server.UIVersion = server.GetParameter(String.Format("{0}", uipath)).ToString()

            Dim uirelease As String = server.GetParameter(String.Format("{0}_Release", uipath)).ToString()
            DateTime.TryParse(uirelease, server.UIRelease)
            If args.Length < 6 Then
                Return
            End If
            Dim webpath As String = args(5).ToString()
            Dim webversion As Object = server.GetParameter(String.Format("{0}", webpath))
            If Not webversion Is Nothing Then
                server.WebVersion = webversion.ToString()

                Dim webrelease As String = server.GetParameter(String.Format("{0}_Release", webpath)).ToString()
                DateTime.TryParse(webrelease, server.WebRelease)
            End If
            If args.Length < 7 Then
                Return
            End If
            Dim empath As String = args(6).ToString()
            Dim emversion As Object = server.GetParameter(String.Format("{0}", empath))
            If Not emversion Is Nothing Then
                server.EMVersion = emversion.ToString()

                Dim emrelease As String = server.GetParameter(String.Format("{0}_Release", empath)).ToString()
                DateTime.TryParse(emrelease, server.EMRelease)
            End If
        End Sub

        <Midarel.Attribute.InvokeAttribute("bac_version")>
        Private Sub AnalyzeBacVersion(ByVal args() As Object)
            ' Builds a version label from the server type's enum name in lower case and appends
            ' the lower-cased parameter stored under that same name when there is one. For
            ' example, ServerType bac_ess_bact with parameter "bac_ess_bact" = "V2" gives
            ' "bac_ess_bactv2"; without the parameter the label is just "bac_ess_bact".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            server.Version = server.ServerType.ToString().ToLowerInvariant()
            ' The release stamp is the local time of this call; nothing is read from the server.
            server.Release = DateTime.Now
            If Not server.GetParameter(server.ServerType.ToString()) Is Nothing Then
                server.Version = String.Format("{0}{1}", server.Version, server.GetParameter(server.ServerType.ToString()).ToString().ToLowerInvariant())
            End If
        End Sub

        <Midarel.Attribute.InvokeAttribute("get_file_timestamp")>
        Private Sub GetFileTimeStamp(ByVal args() As Object)
            ' Lists the remote path in args(3) and stores the first entry's timestamp as the
            ' parameter named args(4) plus "_Release".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = args(3).ToString()
            Try
                ' An empty listing makes lists(0) fail with an exception other than
                ' ProtocolException, which the Catch below does not handle.
                Dim lists As Listing = ftp.List(path, True)
                Dim timestamp As DateTime = DateTime.Now
                ' The pattern "MM-dd-yy hh:mmtt" uses a 12-hour clock with an AM/PM suffix, so a
                ' time part of "04:05PM" becomes 16:05. When parsing fails, TryParseExact replaces
                ' the Now set above with DateTime.MinValue.
                DateTime.TryParseExact(lists(0).TimeStamp, "MM-dd-yy hh:mmtt", _
                               DateTimeFormatInfo.InvariantInfo, _
                               DateTimeStyles.None, _
                               timestamp)
                server.SetParameter(String.Format("{0}_Release", args(4).ToString()), timestamp)
            Catch ex As ProtocolException
                ' FTP reply 550 (file unavailable) is swallowed, so a missing file simply leaves
                ' no release parameter; any other protocol error is rethrown as a ScriptException
                ' carrying the action from args(2).
                If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim action As Scripts.ActionEntity = CType(args(2), Scripts.ActionEntity)
                    Throw New ScriptException(action, ex)
                End If
            End Try
        End Sub

        <InvokeAttribute("confirm_rom_version")>
        Private Sub ConfirmRomVersion(ByVal args() As Object)
            ' Parses the ROM text the same way as AnalyzeRomVersion and then rejects any version
            ' that PatchManager does not list.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim romString As String = CStr(args(1))
            server.SetRomInformation(romString)
            Dim manager As PatchManager = New PatchManager()
            manager.Load()
            If Not manager.Contains(server.Version) Then
                ' The ApplicationException carries no message, so the caller sees only the
                ' exception type.
                Throw New ApplicationException()
            End If
        End Sub

        <InvokeAttribute("confirm_restore_version")>
        Private Sub ConfirmRestoreVersion(ByVal args() As Object)
            ' Makes two checks against the archive args(3) ("archiveName/password", opened as
            ' archiveName + ".zip" in server.RestoreDirectory). First, the version read from
            ' version.txt in the archive must equal server.Version. Second, when args(4) names a
            ' remote data file, the version header of that file on the server must equal the
            ' header of the same file inside the archive.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim dataVersion As String = String.Empty
            ' Without args(4), dataVersion stays empty and the archive-side read below is skipped
            ' as well, so the second check compares two empty strings and passes.
            If args.Length > 4 Then
                Using stream As MemoryStream = New MemoryStream()
                    ' Downloads the remote data file into memory, and the Seek rewinds it before
                    ' reading.
                    Dim ftpfile As FtpFile = ftp.[Get](String.Format("{0}", args(4)), stream)
                    stream.Seek(0, SeekOrigin.Begin)
                    Using reader As StreamReader = New StreamReader(stream)
                        Dim listLines As List(Of String) = New List(Of String)()
                        ' Count <= 3 stops the loop after at most four lines, so only the first
                        ' four lines are searched for the " * " marker.
                        While Not reader.EndOfStream AndAlso listLines.Count <= 3
                            listLines.Add(reader.ReadLine())
                        End While
                        For Each line As String In listLines
                            If line.StartsWith(" * ") Then
                                ' Removes every " * " and keeps the first space-separated word: "
                                ' * 1.2.3 build" gives "1.2.3". When several lines match, the last
                                ' one wins.
                                dataVersion = line.Replace(" * ", "").Split(" "c)(0)
                            End If
                        Next
                    End Using
                End Using
            End If

            Dim filePath As String = server.RestoreDirectory
            ' The text before the first "/" is the archive name and the text between the first and
            ' second "/" is the password; a value with no "/" fails on index 1.
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Using z = New ZipStream(Path.Combine(filePath, String.Concat(directory, ".zip")), file)

                ' romのバージョンチェック
                Dim romVersion As String = String.Empty
                ' When z.Read does not return a positive count, romVersion stays empty, and the
                ' check below then passes only if server.Version is also an empty string.
                If z.Read("version.txt") > 0 Then
                    Dim dataModel As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Using sm As VersionStream = New VersionStream(z.BaseStream, dataModel.GetTemplateFullPath())
                        ' Reads into a throwaway ServerEntity so that server keeps its own values;
                        ' only the Version that was read is compared.
                        Dim sdv As ServerEntity = New ServerEntity()
                        sm.Read(sdv)
                        romVersion = sdv.Version
                    End Using
                End If
                ' String.Equals compares ordinally, so the versions must match exactly, including
                ' case.
                If Not String.Equals(server.Version, romVersion) Then
                    Throw New ApplicationException(String.Format("rom version {0}/{1}", server.Version, romVersion))
                End If

                ' データファイルのバージョンチェック
                Dim dataRomVersion As String = String.Empty
                ' Substring(1) drops the first character of the remote path to form the name of
                ' the entry inside the archive: "/cfg/data.txt" looks up "cfg/data.txt".
                If args.Length > 4 AndAlso z.Read(String.Format("{0}", args(4)).Substring(1)) > 0 Then
                    Using reader As StreamReader = New StreamReader(z.BaseStream)
                        Dim listLines As List(Of String) = New List(Of String)()
                        While Not reader.EndOfStream AndAlso listLines.Count <= 3
                            listLines.Add(reader.ReadLine())
                        End While
                        For Each line As String In listLines
                            If line.StartsWith(" * ") Then
                                dataRomVersion = line.Replace(" * ", "").Split(" "c)(0)
                            End If
                        Next
                    End Using
                End If
                ' The message reuses the "rom version" wording but reports the two data-file
                ' header versions.
                If Not String.Equals(dataVersion, dataRomVersion) Then
                    Throw New ApplicationException(String.Format("rom version {0}/{1}", dataVersion, dataRomVersion))
                End If
            End Using
        End Sub

        <InvokeAttribute("confirm_restore_version_exe")>
        Private Sub ConfirmRestoreVersionExe(ByVal args() As Object)
            ' Reads version.txt from the restore archive args(3) into a fresh ServerEntity and
            ' leaves the decision to VersionValidator with False as its third argument, whereas
            ' the major-only and main-version checks pass True. When version.txt is missing, the
            ' validator gets an entity that holds only its default values.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = server.RestoreDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Using z = New ZipStream(IO.Path.Combine(path, String.Concat(directory, ".zip")), file)
                Dim s = New ServerEntity()
                If z.Read("version.txt") > 0 Then
                    Dim systemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)

                    Using sm As VersionStream = New VersionStream(z.BaseStream, systemModelDefault.GetTemplateFullPath())
                        sm.Read(s)
                    End Using
                End If
                VersionValidator.Validate(server, s, False)
            End Using
        End Sub

        <InvokeAttribute("confirm_restore_version_major")>
        Private Sub ConfirmRestoreVersionMajorOnly(ByVal args() As Object)
            ' Works like ConfirmRestoreVersionExe but passes True to the validator. When args(4)
            ' is "?MainOnly" in any case, the archive's UI, Web and EM versions are set to empty
            ' strings before validation, so only the main version carries a value.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = server.RestoreDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Using z = New ZipStream(IO.Path.Combine(path, String.Concat(directory, ".zip")), file)
                Dim s = New ServerEntity()
                If z.Read("version.txt") > 0 Then
                    Dim systemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)

                    Using sm As VersionStream = New VersionStream(z.BaseStream, systemModelDefault.GetTemplateFullPath())
                        sm.Read(s)
                    End Using
                End If
                If args.Length > 4 AndAlso args(4).ToString().Equals("?MainOnly", StringComparison.OrdinalIgnoreCase) Then
                    s.UIVersion = String.Empty
                    s.WebVersion = String.Empty
                    s.EMVersion = String.Empty
                End If
                VersionValidator.Validate(server, s, True)
            End Using
        End Sub


        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, 発行元)</param>
        <InvokeAttribute("confirm_main_version")>
        Private Sub ConfirmMainVersion(ByVal args() As Object)
            ' Resolves the archive through TryGetZipFileName, starting from _workDirectory, so
            ' keywords such as "restore", "shipping" or "system" map to a real zip; when no file
            ' exists it throws with the system type, server type and requested name in the
            ' message.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            If Not TryGetZipFileName(server, directory, path) Then
                Throw New ApplicationException( _
                    String.Format("対象ファイルが存在しない。System:{0} / Server:{1} / FileName:{2}", server.SystemType, server.ServerType, directory))
            End If
            ' After TryGetZipFileName, directory holds the resolved file name including ".zip" and
            ' path holds its folder, because both were passed ByRef.
            Using z = New ZipStream(IO.Path.Combine(path, directory), file)
                Dim s = New ServerEntity()
                If z.Read("version.txt") > 0 Then
                    Dim systemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)

                    Using sm As VersionStream = New VersionStream(z.BaseStream, systemModelDefault.GetTemplateFullPath())
                        sm.Read(s)
                    End Using
                End If
                VersionValidator.Validate(server, s, True)
            End Using
        End Sub

        <InvokeAttribute("confirm_target_server_version")>
        Private Sub ConfirmTargetServerVersion(ByVal args() As Object)
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' Checks the server against the SoftwareVersion of its "SystemDefault" model instead
            ' of against an archive.
            Dim dataModel As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            UploadVersionValidator.Validate(server, dataModel.SoftwareVersion, True)
        End Sub


        <InvokeAttribute("wifi_control_version")>
        Private Sub AnalyzeWifiControlVersion(ByVal args() As Object)
            ' The text in args(1) goes to VersionAnalyzeManager.AnalyzeForWifiControl together
            ' with the server.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim manager As New VersionAnalyzeManager()
            manager.AnalyzeForWifiControl(server, args(1).ToString())
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, 結果表示用メッセージ, FTP URI(Restoreのみ使用), 出力先指定(""デフォルト/?AVOIDANCEディレクトリずらし/?RECENT最新ファイル), バックアップ対象ファイル群･･･対象ファイル群)</param>
        <InvokeAttribute("backup_manufacture")>
        Private Sub BackupManufacture(ByVal args() As Object)
            ' バックアップファイルの名前
            Dim fileName As String = String.Format("{0}.zip", DateTime.Now.ToString(CStr(args(1)).Split("/"c)(0)))
            ' args(1) is "dateFormat/password": the part before "/" is a DateTime format applied
            ' to the current time to name the zip, and the part after it is the zip password. For
            ' example "yyyyMMdd_HHmm/pw" gives a name made of an eight-digit date, an underscore
            ' and a four-digit time followed by ".zip", protected by "pw".
            Dim filePwd As String = CStr(args(1)).Split("/"c)(1)
            ' args(2) is the assembly key; it selects the file-mapping set used below and is later
            ' passed to ManufactureManager.Load.
            Dim assemble As String = CStr(args(2))
            Dim ftps As List(Of FtpFile) = New List(Of FtpFile)()
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim maps As FileMappingCollection = GetMappingCollection(assemble)
            Dim count As Decimal = 0
            ' Checks for cancellation once before any work and again for each file below, so a
            ' cancel stops the step by throwing ActionCancelException.
            ConfirmCancel(server, Nothing)
            ' Collects every FtpFile array found anywhere in args, whatever its slot, and ignores
            ' values of any other type. BackupManufactureDirectorySkip relies on this by appending
            ' one array per folder after slot 3.
            For Each o As Object In args
                If TypeOf o Is FtpFile() Then
                    For Each ftp As FtpFile In CType(o, FtpFile())
                        ConfirmCancel(server, Nothing)
                        ftps.Add(ftp)
                        Dim mp As FileMappingEntity = maps.GetFileMapping(ftp.RemoteFileName)
                        ' Every file goes into ftps, but only files whose mapping has the Download
                        ' flag add their Count to traffic and raise a progress action; a file with
                        ' no mapping is still backed up.
                        If mp IsNot Nothing AndAlso (mp.FileOperation And FileOperation.Download) = FileOperation.Download Then
                            count += ftp.Count
                            Dim action As ActionEntity = New ActionEntity()
                            action.Request = ftp.RemoteFileName
                            OnActionExecution(server, action, Nothing)
                        End If
                    Next
                End If
            Next
            ' "traffic" holds the summed Count of the counted files, and the update status lets
            ' listeners read it.
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = _workDirectory
            manager.ZipFileName = fileName
            manager.Password = filePwd
            manager.Server = server
            manager.Load(assemble)
            ' args(3) picks the output. "?AVOIDANCE" writes into a new folder "<all-users app
            ' data>\backup\<server name>\<yyyyMMddHHmmss>"; "?RECENT" reuses the folder and zip
            ' name of the previous backup; any other value keeps _workDirectory and the new name.
            ' Both keywords are matched without regard to case.
            Dim destination As String = CStr(args(3))
            If String.Equals(destination, "?AVOIDANCE", StringComparison.InvariantCultureIgnoreCase) Then
                Dim sb As StringBuilder = New StringBuilder()
                sb.AppendFormat("{0}\backup\", PSC.Framework.Util.AppUtils.GetAllUsersAppDataPath())
                sb.Append(server.Name)
                sb.Append("\")
                sb.Append(DateTime.Now.ToString("yyyyMMddHHmmss"))
                manager.WorkDirectory = sb.ToString()
                ' The time-stamped folder normally does not exist yet, so it is created before
                ' Backup writes into it.
                If Not Directory.Exists(manager.WorkDirectory) Then
                    Directory.CreateDirectory(manager.WorkDirectory)
                End If
            ElseIf String.Equals(destination, "?RECENT", StringComparison.InvariantCultureIgnoreCase) Then
                ' If no backup has run yet, _recentFileName is Nothing and both values become
                ' Nothing.
                manager.WorkDirectory = Path.GetDirectoryName(_recentFileName)
                manager.ZipFileName = Path.GetFileName(_recentFileName)
            End If
            ' With no files collected, the overload of Backup without arguments is used.
            If ftps.Count = 0 Then
                manager.Backup()
            Else
                manager.Backup(ftps.ToArray())
            End If
            ' Saved only after the backup so that later steps in the same run reach this archive;
            ' with "?AVOIDANCE" it points into the time-stamped folder.
            _recentFileName = Path.Combine(manager.WorkDirectory, manager.ZipFileName)
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, 結果表示用メッセージ, FTP URI(Restoreのみ使用), ファイル構成(Midarel.Entity.ServerEntity.ServerType))</param>
        <InvokeAttribute("restore_manufacture")>
        Private Sub RestoreManufacture(ByVal args() As Object)
            ' Uploads the files of an archive back to the server. args(3) is "name/password" and
            ' args(4) the assembly key. The name chooses the archive: "restore" is the last
            ' backup, "shipping" the package VersionManager lists for this system type and
            ' version, "choice" is backup.zip and "update" is versionup.zip in RestoreDirectory,
            ' and any other name becomes name + ".zip" in _workDirectory.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            If String.Equals(directory, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                directory = IO.Path.GetFileName(_recentFileName)
                path = IO.Path.GetDirectoryName(_recentFileName)
            ElseIf String.Equals(directory, "shipping", StringComparison.InvariantCultureIgnoreCase) Then
                Dim versionManager = New VersionManager()
                versionManager.Load()
                ' If no shipping package matches, directory keeps the bare text "shipping" with no
                ' ".zip", and path stays _workDirectory.
                Dim version = versionManager.GetVersion(server.SystemType, server.Version)
                ' 該当データが見つかればZipファイル特定
                If version IsNot Nothing Then
                    ' version.Path is taken relative to the application folder.
                    Dim versionFile = IO.Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), version.Path)
                    directory = IO.Path.GetFileName(versionFile)
                    path = IO.Path.GetDirectoryName(versionFile)
                End If
            ElseIf String.Equals(directory, "choice", StringComparison.InvariantCultureIgnoreCase) Then
                directory = "backup.zip"
                path = server.RestoreDirectory
            ElseIf String.Equals(directory, "update", StringComparison.InvariantCultureIgnoreCase) Then
                directory = "versionup.zip"
                path = server.RestoreDirectory
            Else
                directory = directory & ".zip"
            End If
            ' パスワードで解凍 ＆ アップロード
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = path
            manager.ZipFileName = directory
            manager.Password = file
            manager.Server = server
            manager.Load(assemble)
            ' Restore returns the archive entries to upload; their order decides how often remote
            ' folders are created below.
            Dim archives As ArchiveFileCollection = manager.Restore()
            Dim count As Decimal = 0
            Dim prev As String = String.Empty
            For Each entity As ArchiveFileEntry In archives
                OnProcessStateChange(ProcessState.valid, entity.Name)
                ' A remote folder is created only when the folder changes from one entry to the
                ' next, so entries grouped by folder create each folder once, while a folder whose
                ' entries are spread apart gets repeated create calls.
                If Not prev = entity.DirectoryName Then
                    ' Local separators become "/" and a leading "/" is added, so "data\sub"
                    ' becomes "/data/sub".
                    Dim p = "/" & entity.DirectoryName.Replace(IO.Path.DirectorySeparatorChar, "/"c)
                    FtpClientHelper.MakeDirectoryRecursively(ftp, p)
                    prev = entity.DirectoryName
                End If
                Dim value As FtpFile = Nothing
                ' The upload call depends on the system type: the three ocs types skip zero-length
                ' entries and use an empty FtpFile so that value is never Nothing; the Linux types
                ' prefix "/" to the path; every other type uploads to FullName as it is.
                Select Case server.SystemType
                    Case SystemTypes.brk_ocs_server, SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                        value = If(entity.Length > 0, ftp.Put(entity.Stream, entity.FullName), New FtpFile(CType(Nothing, Stream), CType(Nothing, String)))
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client, SystemTypes.tph_Linux_server, SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                        value = ftp.Put(entity.Stream, "/" & entity.FullName)
                    Case Else
                        value = ftp.Put(entity.Stream, entity.FullName)
                End Select
                ' Sums FtpFile.Count over all uploads; the total is published as "traffic" after
                ' the loop.
                count += value.Count
                Dim action = New ActionEntity()
                action.Request = entity.FullName
                OnActionExecution(server, action, Nothing)
            Next
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            ' A last state change with an empty name is sent once the loop is done.
            OnProcessStateChange(ProcessState.valid, String.Empty)
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, Midarel.Entity.ServerEntity.SystemType)</param>
        <InvokeAttribute("restore_specific_data")>
        Private Sub RestoreSpecificData(ByVal args() As Object)
            ' Runs RestoreManufacture once for each TruncateGroup flag set on the server, putting
            ' the flag's ValueAttribute text in slot 4 as the assembly key. With two groups
            ' selected, two restores run from the same archive args(3), each with its own key.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                ' (TruncateGroup And g) <> g skips flags that are not set; None is excluded
                ' explicitly so it never runs, even where the And test alone would let it through.
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                RestoreManufacture(New Object() {args(0), args(1), args(2), args(3), key})
            Next
        End Sub

        <InvokeAttribute("truncate_specific_data")>
        Private Sub TruncateSpecificData(ByVal args() As Object)
            ' For each selected TruncateGroup, deletes the remote entries named by the device's
            ' truncate entry whose file mapping for that group's key has the Remove flag.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' Requires Load to have filled _command; GetDevice picks the device by system type and
            ' server type.
            Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)

            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                Dim trunc As TruncateEntity = device.TruncateCollection.GetEntity(g)
                ' A group with no truncate entry for this device is skipped without reporting
                ' anything.
                If trunc Is Nothing Then
                    Continue For
                End If
                Dim files As List(Of ListEntry) = New List(Of ListEntry)()
                ' trunc.Name holds ";"-separated remote folders, and a trailing "*" also lets
                ' subfolders be deleted. "/log;/tmp*" lists /log for files only and /tmp for files
                ' and folders; Replace removes every "*" in the token, not only the last one.
                For Each token As String In trunc.Name.Split(";"c)
                    Dim force As Boolean = False
                    If token.EndsWith("*") Then
                        token = token.Replace("*", String.Empty)
                        force = True
                    End If
                    Dim value As String = String.Empty
                    ' The log and cmd ocs server types list with the pattern "*"; every other type
                    ' lists with an empty pattern.
                    If server.SystemType = SystemTypes.log_ocs_server OrElse server.SystemType = SystemTypes.cmd_ocs_server Then
                        value = "*"
                    End If
                    ' Linux types change into the folder before listing it.
                    If server.SystemType = SystemTypes.tfm_Linux_server OrElse server.SystemType = SystemTypes.tfm_Linux_client Then
                        ftp.SetDirectory(token)
                    End If
                    Dim lists As Listing = ftp.List(value, token, True)
                    For Each entry As ListEntry In lists
                        ' Skips blank names and names made only of dots, which removes "." and
                        ' ".." entries; folders pass only when the folder token ended with "*".
                        If String.IsNullOrEmpty(entry.Name) OrElse String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) OrElse (entry.Type = EntryType.directory AndAlso Not force) Then
                            Continue For
                        End If
                        files.Add(entry)
                    Next
                Next
                Dim count As Decimal = 0
                For Each ftp_file As ListEntry In files
                    ' The mapping key is "path/name" exactly as the listing reports it, so mapping
                    ' entries must use the listing's path form. GetMappingCollection reloads the
                    ' mapping file for every entry.
                    Dim fm As FileMappingEntity = GetMappingCollection(key).GetFileMapping(String.Format("{0}/{1}", ftp_file.Path, ftp_file.Name))
                    If fm IsNot Nothing AndAlso (fm.FileOperation And FileOperation.Remove) = FileOperation.Remove Then
                        ' The path is normalised to "/" separators before it is used in FTP
                        ' commands.
                        Dim directory As String = ftp_file.Path.Replace(Path.DirectorySeparatorChar, "/"c)
                        If server.SystemType = SystemTypes.tfm_Linux_server OrElse server.SystemType = SystemTypes.tfm_Linux_client Then
                            ' For Linux types a relative path gets a leading "/", and the session
                            ' first returns to the root and then changes into that folder so that
                            ' the Delete calls below resolve from it.
                            If Not directory.StartsWith("/") Then
                                directory = "/"c & directory
                                ftp.SetDirectory("/")
                                ftp.SetDirectory(directory)
                            End If
                        End If
                        If ftp_file.Type = EntryType.file Then
                            ' A file deletion adds its FtpFile Count to the group total.
                            Dim ff = ftp.Delete(directory, ftp_file.Name)
                            count += ff.Count
                        ElseIf ftp_file.Type = EntryType.directory Then
                            If server.SystemType = SystemTypes.tfm_Linux_server OrElse server.SystemType = SystemTypes.tfm_Linux_client Then
                                ftp.SetDirectory(directory & ftp_file.Name)
                            End If
                            ' Deleting the folder's contents returns a set of FtpFile results, and
                            ' each one adds its Count to the total.
                            Dim ft = ftp.Delete(String.Concat(directory, ftp_file.Name), "", True, True)
                            For Each f As FtpFile In ft
                                count += f.Count
                            Next
                            If server.SystemType = SystemTypes.tfm_Linux_server OrElse server.SystemType = SystemTypes.tfm_Linux_client Then
                                ftp.SetDirectory(directory)
                            End If
                            ' Then removes the folder itself. The name is appended to directory
                            ' with no separator, so the listed path must end with "/".
                            ftp.Invoke(FtpCommand.RemoveDirectory, directory & ftp_file.Name)
                        End If
                        Dim action As ActionEntity = New ActionEntity()
                        action.Service = Scripts.Service.del
                        action.Request = ftp_file.Name
                        OnActionExecution(server, action, Nothing)
                    End If
                Next
                ' "traffic" is set once per group, so each group overwrites the total of the group
                ' before it.
                server.SetParameter("traffic", count)
                OnStatusChanged(ControlStatus.update, server)
            Next
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, ファイル構成(Midarel.Entity.ServerEntity.ServerType), ターゲットファイル名)</param>
        <InvokeAttribute("extract_files")>
        Private Sub ExtractFiles(ByVal args() As Object)
            ' Extracts the archive from the most recent backup, using the password after "/" in
            ' args(3) and the assembly key in args(4).
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim pass As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = Path.GetDirectoryName(_recentFileName)
            manager.ZipFileName = Path.GetFileName(_recentFileName)
            manager.Password = pass
            manager.Server = server
            manager.Load(assemble)
            manager.Extract()
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, argments)</param>
        <InvokeAttribute("backup_manufacture_skipdir")>
        Private Sub BackupManufactureDirectorySkip(ByVal args() As Object)
            ' 送信元サーバ情報の取得
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' FTP操作オブジェクトの取得
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' action.Request is split by StringUtils.SplitData into the tokens listed in the note
            ' below. Tokens 3 to 5 become slots 1 to 3 of the BackupManufacture call
            ' ("format/password", assembly key, destination), tokens(1) lists the folders, and
            ' tokens(6) "SKIP" lets unreadable folders be passed over.
            Dim action As ActionEntity = CType(args(2), ActionEntity)
            ' 引数分割
            Dim tokens() As String = PSC.Framework.Util.StringUtils.SplitData(action.Request) ' (Path, Args, Insert, Sub, FullName, Assemble, Pwd, [ModeSkip])

            ' バックアップファイル作成用引数リスト作成
            Dim backupargs As List(Of Object) = New List(Of Object)()
            ' Slot 0 of the forwarded arguments is the server, as BackupManufacture expects.
            backupargs.Add(server)
            backupargs.Add(tokens(3))
            backupargs.Add(tokens(4))
            backupargs.Add(tokens(5))

            ' ディレクトリ操作の取得
            Dim paths As String() = tokens(1).Split(";"c)
            ' Each ";"-separated spec in tokens(1) is split into a folder running from its first
            ' "/" through its last "/" (baths) and a file pattern starting at its first "*"
            ' (faths); the two lists stay aligned by index.
            Dim baths As List(Of String) = New List(Of String)()
            Dim faths As List(Of String) = New List(Of String)()
            For Each token As String In paths
                Dim path As String = token.Substring(token.IndexOf("/"), token.LastIndexOf("/") - token.IndexOf("/") + 1)
                baths.Add(path)
                If token.IndexOf("*") > -1 AndAlso token.IndexOf("*") <> token.Length - 1 Then
                    faths.Add(token.Substring(token.IndexOf("*")))
                Else
                    faths.Add(String.Empty)
                End If
            Next

            ' Collects the folders skipped because of listing errors; they are written into the
            ' archive after the backup.
            Dim entitys As LogCollection = New LogCollection()
            ' スキップしたファイルの設定(バックアップファイルの先頭で設定)
            Dim noneExists As List(Of String) = New List(Of String)()
            For index As Integer = 0 To baths.Count - 1
                ' For Linux types, a CWD reply other than 250 skips the folder silently: no skip
                ' entry, no empty-folder entry and no progress line.
                Select Case server.SystemType
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                        ' ディレクトリが存在しない場合、出力しない
                        Dim message As Invoke = ftp.Invoke(FtpCommand.ChangeDirectory, baths(index), False)
                        If message.Response.Code <> 250 Then
                            Continue For
                        End If
                End Select
                Try
                    ' 対象ファイル群の取得
                    Dim items As FtpFile() = ftp.[Get](baths(index), faths(index), False)
                    ' Each folder's array is appended after slot 3; BackupManufacture finds it by
                    ' type, not by position.
                    backupargs.Add(items)
                    ' A folder that returns no files is recorded so that the archive can list it
                    ' as empty.
                    If items.Length = 0 Then
                        noneExists.Add(baths(index))
                    End If
                Catch ex As ProtocolException
                    Dim [error] As Boolean = True
                    ' Because [error] is True, the comparison holds only when tokens(6) is "SKIP"
                    ' in any case; the folder is then logged and skipped, and otherwise the
                    ' protocol error is rethrown.
                    If [error] = String.Equals("SKIP", tokens(6), StringComparison.OrdinalIgnoreCase) Then
                        Dim entity = New LogEntity()
                        entity.FileName = baths(index)
                        entitys.Add(entity)
                        OnActionExecution(server, New ActionEntity() With { _
                            .Request = String.Format("SKIP DIRECTORY : {0} [{1}]", baths(index), ex.Message)
                        }, Nothing)
                        ' SKIP設定ならデバイスログ抽出では例外発生しない
                        Continue For
                    End If
                    Throw
                End Try
                ' A clone of the script action carries the progress text "folder pattern", so the
                ' original action's Request stays unchanged.
                Dim copied As ActionEntity = action.Clone()
                copied.Request = String.Format("{0} {1}", baths(index), faths(index))
                OnActionExecution(server, copied, Nothing)
            Next
            ' バックアップファイル本格作成
            BackupManufacture(backupargs.ToArray())

            ' ログファイルの出力
            Dim manager = New ManufactureManager()
            ' A second manager opens the archive just written, with the same password. It adds
            ' the list of skipped folders and the list of empty folders.
            manager.WorkDirectory = Path.GetDirectoryName(_recentFileName)
            manager.ZipFileName = Path.GetFileName(_recentFileName)
            manager.Password = CStr(tokens(3)).Split("/"c)(1)
            manager.Server = server
            ' ログファイル作成
            manager.AddSkipTxt(entitys)
            ' Folders passed over by the Linux CWD check appear in neither list.
            manager.AddEmptyDirectory(noneExists)
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, 結果表示用メッセージ, FTP URI(Restoreのみ使用), ファイル構成(Midarel.Entity.ServerEntity.ServerType))</param>
        <InvokeAttribute("restore_manufacture_fix")>
        Private Sub RestoreManufactureFix(ByVal args() As Object)
            ' Works like RestoreManufacture but resolves the archive with TryGetZipFileName, which
            ' also understands "system", and returns quietly when the archive file does not exist.
            ' args(5) "?MainOnly" sets ValidateMainVersionOnly on the manager before Restore runs.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            If Not TryGetZipFileName(server, directory, path) Then
                ' UI等の単独アップロードの場合は解析対象外(Rom)
                Return
            End If
            ' パスワードで解凍 ＆ アップロード
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = path
            manager.ZipFileName = directory
            manager.Password = file
            manager.Server = server
            manager.Load(assemble)
            If args.Length > 5 AndAlso args(5).ToString().Equals("?MainOnly", StringComparison.OrdinalIgnoreCase) Then
                manager.ValidateMainVersionOnly = True
            End If
            Dim archives As ArchiveFileCollection = manager.Restore()
            Dim count As Decimal = 0
            Dim prev As String = String.Empty
            For Each entity As ArchiveFileEntry In archives
                OnProcessStateChange(ProcessState.valid, entity.Name)
                If Not prev = entity.DirectoryName Then
                    ' Unlike RestoreManufacture, no leading "/" is added before the folder path is
                    ' created.
                    Dim p = entity.DirectoryName.Replace(IO.Path.DirectorySeparatorChar, "/"c)
                    FtpClientHelper.MakeDirectoryRecursively(ftp, p)
                    prev = entity.DirectoryName
                End If
                Dim value As FtpFile = Nothing
                Select Case server.SystemType
                    Case SystemTypes.brk_ocs_server, SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                        value = If(entity.Length > 0, ftp.Put(entity.Stream, entity.FullName), New FtpFile(CType(Nothing, Stream), CType(Nothing, String)))
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client, SystemTypes.tph_Linux_server, SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                        value = ftp.Put(entity.Stream, "/" & entity.FullName)
                    Case Else
                        value = ftp.Put(entity.Stream, entity.FullName)
                End Select
                count += value.Count
                Dim action = New ActionEntity()
                action.Request = entity.FullName
                OnActionExecution(server, action, Nothing)
            Next
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            OnProcessStateChange(ProcessState.valid, String.Empty)
        End Sub

        <InvokeAttribute("restore_manufacture_child")>
        Private Sub RestoreManufactureWithChildren(ByVal args() As Object)
            ' Follows the same flow as RestoreManufactureFix without the MainOnly option. args(5)
            ' is required: "CHILD" in any case calls RestoreWithChildren, and any other value
            ' calls Restore.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            Dim targets As String = CStr(args(5))
            If Not TryGetZipFileName(server, directory, path) Then
                Return
            End If
            ' パスワードで解凍 ＆ アップロード
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = path
            manager.ZipFileName = directory
            manager.Password = file
            manager.Server = server
            manager.Load(assemble)
            ' Only the method that builds the entry list changes; the upload loop below is the
            ' same for both.
            Dim archives As ArchiveFileCollection = If(targets.Equals("CHILD", StringComparison.OrdinalIgnoreCase), manager.RestoreWithChildren(), manager.Restore())
            Dim count As Decimal = 0
            Dim prev As String = String.Empty
            For Each entity As ArchiveFileEntry In archives
                OnProcessStateChange(ProcessState.valid, entity.Name)
                If Not prev = entity.DirectoryName Then
                    Dim p = entity.DirectoryName.Replace(IO.Path.DirectorySeparatorChar, "/"c)
                    FtpClientHelper.MakeDirectoryRecursively(ftp, p)
                    prev = entity.DirectoryName
                End If
                Dim value As FtpFile = Nothing
                Select Case server.SystemType
                    Case SystemTypes.brk_ocs_server, SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                        value = If(entity.Length > 0, ftp.Put(entity.Stream, entity.FullName), New FtpFile(CType(Nothing, Stream), CType(Nothing, String)))
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client, SystemTypes.tph_Linux_server, SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                        value = ftp.Put(entity.Stream, "/" & entity.FullName)
                    Case Else
                        value = ftp.Put(entity.Stream, entity.FullName)
                End Select
                count += value.Count
                Dim action = New ActionEntity()
                action.Request = entity.FullName
                OnActionExecution(server, action, Nothing)
            Next
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            OnProcessStateChange(ProcessState.valid, String.Empty)
        End Sub

        <InvokeAttribute("restore_specific_data_fix")>
        Private Sub RestoreSpecificDataFix(ByVal args() As Object)
            ' Runs RestoreManufactureFix for each selected group, moving the caller's args(4) into
            ' slot 5 so that a "?MainOnly" option still arrives while slot 4 becomes the group
            ' key; args(4) must therefore be present.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                RestoreManufactureFix(New Object() {args(0), args(1), args(2), args(3), key, args(4)})
            Next
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, 結果表示用メッセージ, FTP URI(Restoreのみ使用), ファイル構成(Midarel.Entity.ServerEntity.ServerType))</param>
        <InvokeAttribute("restore_notexist_data")>
        Private Sub RestoreNotExistData(ByVal args() As Object)
            ' Uploads only the archive entries that are missing on the server: each entry from
            ' CheckExistRestore is looked up by name in its folder and skipped when the listing is
            ' not empty. No traffic total is built and no update status is raised.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            If Not TryGetZipFileName(server, directory, path) Then
                ' UI等の単独アップロードの場合は解析対象外(Rom)
                Return
            End If
            ' パスワードで解凍 ＆ アップロード
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = path
            manager.ZipFileName = directory
            manager.Password = file
            manager.Server = server
            manager.Load(assemble)
            If args.Length > 5 AndAlso args(5).ToString().Equals("?MainOnly", StringComparison.OrdinalIgnoreCase) Then
                manager.ValidateMainVersionOnly = True
            End If
            Dim archives As ArchiveFileCollection = manager.CheckExistRestore()
            Dim prev As String = String.Empty
            For Each entity As ArchiveFileEntry In archives
                ' Ensures the folder passed to List ends with "\": "data" becomes "data\" and
                ' "data\" stays as it is.
                Dim p As String = If(entity.DirectoryName.EndsWith("\"), entity.DirectoryName, String.Format("{0}\", entity.DirectoryName))
                Dim entries As Listing = ftp.List(entity.Name, p, False)
                If entries.Count > 0 Then
                    Continue For
                End If
                OnProcessStateChange(ProcessState.valid, entity.Name)
                If Not prev = entity.DirectoryName Then
                    ' The leading "/" makes the created folder absolute, as in RestoreManufacture.
                    Dim remoteDirectory = "/" & entity.DirectoryName.Replace(IO.Path.DirectorySeparatorChar, "/"c)
                    FtpClientHelper.MakeDirectoryRecursively(ftp, remoteDirectory)
                    prev = entity.DirectoryName
                End If
                Dim value As FtpFile = Nothing
                Select Case server.SystemType
                    Case SystemTypes.brk_ocs_server, SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                        value = If(entity.Length > 0, ftp.Put(entity.Stream, entity.FullName), New FtpFile(CType(Nothing, Stream), CType(Nothing, String)))
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client, SystemTypes.tph_Linux_server, SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                        value = ftp.Put(entity.Stream, "/" & entity.FullName)
                    Case Else
                        value = ftp.Put(entity.Stream, entity.FullName)
                End Select
                Dim action = New ActionEntity()
                action.Request = entity.FullName
                OnActionExecution(server, action, Nothing)
            Next
            OnProcessStateChange(ProcessState.valid, String.Empty)
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, Midarel.Entity.ServerEntity.SystemType)</param>
        <InvokeAttribute("truncate_specific_data_skipdir")>
        Private Sub TruncateSpecificDataDirectorySkip(ByVal args() As Object)
            ' 送信元サーバ情報の取得
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' FTP操作オブジェクトの取得
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' スキップモード取得
            Dim mode As String = If(args.Length > 4, args(4).ToString(), String.Empty)

            ' Deletes like TruncateSpecificData, with two differences: a listing error is
            ' tolerated when args(4) is "SKIP", and folders are removed through
            ' RemoveAllSubDirectory, which reports each nested entry. For the log and cmd ocs
            ' types the "*" pattern is used only when ServerType is Undefined; Standalone keeps
            ' the empty pattern.
            Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
            ' MO_SCRIPT_TRUNCATEタグ内のタグ処理(タグ分繰り返し)
            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                Dim trunc As TruncateEntity = device.TruncateCollection.GetEntity(g)
                If trunc Is Nothing Then
                    Continue For
                End If
                ' 対象ファイル群取得
                Dim files As List(Of ListEntry) = New List(Of ListEntry)()
                For Each directory As String In trunc.Name.Split(";"c)
                    Dim force As Boolean = False
                    If directory.EndsWith("*") Then
                        directory = directory.Replace("*", String.Empty)
                        force = True
                    End If
                    Dim request As String = String.Empty
                    Select Case server.SystemType
                        Case SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                            Select Case server.ServerType
                                Case ServerTypes.Undefined
                                    request = "*"
                                Case ServerTypes.Standalone
                            End Select
                        Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                            ftp.SetDirectory(directory)
                    End Select
                    Dim [error] As Boolean = False
                    Dim lists As Listing = Nothing
                    Try
                        lists = ftp.List(request, directory, True)
                    Catch ex As ProtocolException
                        [error] = True
                        ' Because [error] is True, the test passes only when mode is "SKIP" in any
                        ' case; Continue For then moves on to the next folder in trunc.Name, and
                        ' any other mode rethrows.
                        If [error] = String.Equals("SKIP", mode, StringComparison.OrdinalIgnoreCase) Then
                            OnActionExecution(server, New ActionEntity() With { _
                                .Request = String.Format("SKIP DIRECTORY : {0} [{1}]", directory, ex.Message)
                            }, Nothing)
                            ' SKIP設定ならデバイスログ抽出では例外発生しない
                            Continue For
                        End If
                        Throw
                    End Try
                    For Each entry As ListEntry In lists
                        If String.IsNullOrEmpty(entry.Name) OrElse String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) OrElse (entry.Type = EntryType.directory AndAlso Not force) Then
                            Continue For
                        End If
                        files.Add(entry)
                    Next
                Next
                ' 対象ファイル群削除
                Dim count As Decimal = 0
                For Each ftp_file As ListEntry In files
                    Dim fm As FileMappingEntity = GetMappingCollection(key).GetFileMapping(String.Format("{0}/{1}", ftp_file.Path, ftp_file.Name))
                    ' Entries with no mapping, or whose mapping lacks the Remove flag, are left
                    ' alone.
                    If fm Is Nothing OrElse (Not ((fm.FileOperation And FileOperation.Remove) = FileOperation.Remove)) Then
                        Continue For
                    End If
                    Dim directory As String = ftp_file.Path.Replace(Path.DirectorySeparatorChar, "/"c)
                    Select Case server.SystemType
                        Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                            ' For Linux types a relative path gets a leading "/", and the session
                            ' resets to the root before changing into that folder.
                            If Not directory.StartsWith("/") Then
                                directory = "/"c & directory
                                ftp.SetDirectory("/")
                                ftp.SetDirectory(directory)
                            End If
                    End Select
                    Select Case ftp_file.Type
                        Case EntryType.[file]
                            Dim ff As FtpFile = ftp.Delete(directory, ftp_file.Name)
                            count += ff.Count
                        Case EntryType.directory
                            ' The folder name is appended to directory with no separator, so the
                            ' listed path must end with "/"; the recursion returns the Count of
                            ' everything it deleted.
                            count += Me.RemoveAllSubDirectory(server, ftp, String.Format("{0}{1}", directory, ftp_file.Name))
                    End Select
                    Dim action = New ActionEntity()
                    action.Service = Scripts.Service.del
                    action.Request = ftp_file.Name
                    OnActionExecution(server, action, Nothing)
                Next
                server.SetParameter("traffic", count)
                OnStatusChanged(ControlStatus.update, server)
            Next
        End Sub

        ''' <summary>
        ''' Deletes a remote folder depth-first: it lists the folder, deletes each file, recurses
        ''' into each subfolder in listing order, and finally removes the folder itself, returning
        ''' the summed Count of deleted files. For "/a" holding file f1 and folder b with file f2,
        ''' it deletes f1, then f2, removes "/a/b/", and then removes "/a/". Each deleted file or
        ''' folder raises a "del" progress action.
        ''' </summary>
        Private Function RemoveAllSubDirectory(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal targetPath As String) As Decimal
            ' A trailing "/" is guaranteed so that child names can be appended directly.
            Dim directory As String = If(targetPath.EndsWith("/", StringComparison.OrdinalIgnoreCase), targetPath, String.Format("{0}/", targetPath))
            Dim count As Decimal = 0
            ' Uses the same pattern choice as the callers: "*" only for Undefined log and cmd ocs
            ' servers, empty otherwise.
            Dim request As String = String.Empty
            Select Case server.SystemType
                Case SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                    Select Case server.ServerType
                        Case ServerTypes.Undefined
                            request = "*"
                        Case ServerTypes.Standalone
                    End Select
                Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                    ftp.SetDirectory(directory)
            End Select
            Dim lists As Listing = ftp.List(request, directory, True)
            For Each entry As ListEntry In lists
                ' Blank and dot-only names such as "." and ".." are skipped, which keeps the
                ' recursion from turning back on the same or the parent folder.
                If String.IsNullOrEmpty(entry.Name) OrElse String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Continue For
                End If
                Select Case entry.Type
                    Case EntryType.[file]
                        Dim value As FtpFile = ftp.Delete(directory, entry.Name)
                        count += value.Count
                        OnActionExecution(server, New ActionEntity() With {
                            .Service = Scripts.Service.del,
                            .Request = entry.Name
                        }, Nothing)
                    Case EntryType.directory
                        count += Me.RemoveAllSubDirectory(server, ftp, String.Format("{0}{1}", directory, entry.Name))
                        OnActionExecution(server, New ActionEntity() With {
                            .Service = Scripts.Service.del,
                            .Request = entry.Name
                        }, Nothing)
                End Select
            Next

            Select Case server.SystemType
                Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                    ' ディレクトリがファイルだと、エラーとなる場合がある
                    ftp.SetDirectory(Path.GetDirectoryName(targetPath).Replace(Path.DirectorySeparatorChar, "/"c).TrimEnd("/"c) & "/")
            End Select
            ' RemoveDirectory runs last, once everything inside the folder has been deleted.
            ftp.Invoke(FtpCommand.RemoveDirectory, directory)
            Return count
        End Function

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient)</param>
        <InvokeAttribute("backup_history")>
        Private Sub BackupSettingHistory(ByVal args() As Object)
            ' 送信元サーバ情報の取得
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' FTP操作オブジェクトの取得
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' args(3) is "/"-separated, with tokens(1) the base folder and tokens(2) the target
            ' folder name ("x/hist/week1" gives "hist" and "week1"); args(4) is the listing
            ' pattern, args(5) is "name/password" and args(6) is the assembly key.
            Dim action As Scripts.ActionEntity = CType(args(2), Scripts.ActionEntity)
            ' 引数分割
            Dim tokens() As String = CStr(args(3)).Split("/"c) ' (Path, Sub, Target, Assemble, Password)
            Dim mode As String = CStr(args(4))
            Dim password As String = CStr(args(5)).Split("/"c)(1)
            Dim assemble As String = CStr(args(6))

            Dim cycle As Integer = 0
            Dim week As Integer = 0

            ' Only the Linux client type needs the session reset to the root and then moved into
            ' the base folder before listing.
            If server.SystemType = SystemTypes.tfm_Linux_client Then
                ftp.SetDirectory("/")
                ftp.SetDirectory(tokens(1))
            End If
            ' 履歴ディレクトリ群の取得
            Dim hits As Boolean = False
            ' The backup proceeds only when some entry in the base folder has a name ending with
            ' tokens(2), compared without regard to case; otherwise the method returns without a
            ' backup.
            Dim list As Listing = ftp.List(mode, tokens(1), False)
            For Each e As ListEntry In list
                If e.Name.EndsWith(tokens(2), StringComparison.InvariantCultureIgnoreCase) Then
                    hits = True
                    Exit For
                End If
            Next
            If Not hits Then
                Return
            End If
            ' バックアップ対象ファイル群の取得
            Dim files As List(Of FtpFile) = New List(Of FtpFile)()
            If server.SystemType = SystemTypes.tfm_Linux_client Then
                ftp.SetDirectory(String.Format("/{0}/{1}", tokens(1), tokens(2)))
            End If
            ' The listing of "/base/target" gives the dated subfolders whose contents are
            ' collected.
            Dim lists As Listing = ftp.List(mode, String.Format("/{0}/{1}", tokens(1), tokens(2)), True)
            ConfirmCancel(server, action)
            Dim count As Decimal = 0
            For Each entry As ListEntry In lists
                ' 一連の処理は、キャンセル可能
                ConfirmCancel(server, action)
                ' Only subfolders with names that are not made only of dots are used; plain files
                ' directly in the target folder are not collected.
                If Not entry.Type = EntryType.directory Then
                    Continue For
                End If
                ' ○○週目の下にある日付ファイルを取りに行く
                ' 日付ディレクトリ
                If String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Continue For
                End If
                Dim p = String.Format("{0}/{1}", entry.Path, entry.Name)
                If server.SystemType = SystemTypes.tfm_Linux_client Then
                    ftp.SetDirectory(p)
                End If
                ' Each subfolder's contents come from Get with an empty pattern; every file adds
                ' to traffic and raises a progress action naming the remote file.
                For Each ftp_file As FtpFile In ftp.[Get](p, String.Empty, False)
                    count += ftp_file.Count
                    files.Add(ftp_file)
                    OnActionExecution(server, New ActionEntity With {.Request = ftp_file.RemoteFileName}, Nothing)
                Next
            Next
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            Dim manager = New ManufactureManager()
            manager.WorkDirectory = Path.GetDirectoryName(_recentFileName)
            manager.ZipFileName = _recentFileName
            manager.Password = password
            manager.Server = server
            manager.Load(assemble)
            ' The collected files are backed up into the archive named by the latest backup, using
            ' the password and assembly key from args.
            manager.Backup(files.ToArray())
        End Sub

        <InvokeAttribute("backup_trend_data")>
        Private Sub BackupTrendData(ByVal args() As Object)
            ' Downloads the trend files under args(3) into the folder of the latest backup and
            ' records each one as a restorable entry in trend.txt in that folder, keeping the
            ' entries already there. args(4) is the listing pattern used at the top level.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim action = CType(args(2), ActionEntity)
            Dim dir As String = Convert.ToString(args(3))
            Dim mode As String = Convert.ToString(args(4))
            Dim pwd As String = Convert.ToString(args(5))
            Dim directory As String = Path.GetDirectoryName(_recentFileName)
            ' Only the Linux client type resets the session to the root and moves into dir before
            ' downloading.
            If server.SystemType = SystemTypes.tfm_Linux_client Then
                ftp.SetDirectory("/")
                ftp.SetDirectory(dir)
            End If
            ' One Get call saves the matching top-level files into the local backup folder;
            ' subfolders are then fetched one level deep in the loop below.
            Dim files As List(Of FtpFile) = New List(Of FtpFile)(ftp.[Get](dir, mode, directory, True, False))
            Dim lists As Listing = ftp.List(mode, dir, True)
            ConfirmCancel(server, action)
            Dim count As Decimal = 0
            For Each entry As ListEntry In lists
                ' 一連の処理は、キャンセル可能
                ConfirmCancel(server, action)
                If Not entry.Type = EntryType.directory Then
                    Continue For
                End If
                ' Dot-only names are skipped so that "." and ".." are not fetched as subfolders.
                If String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Continue For
                End If
                Dim p = String.Format("{0}/{1}", entry.Path, entry.Name)
                If server.SystemType = SystemTypes.tfm_Linux_client Then
                    ftp.SetDirectory(p)
                End If
                For Each ftp_file As FtpFile In ftp.[Get](p, String.Empty, directory, True, False)
                    count += ftp_file.Count
                    files.Add(ftp_file)
                    OnActionExecution(server, New ActionEntity With {.Request = ftp_file.RemoteFileName}, Nothing)
                Next
            Next
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            Dim dataModel = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim fileName As String = Path.Combine(directory, "trend.txt")
            ' FTPダウンロードしたトレンドデータがLogEntityCollectionに存在するならLogEntityCollectionに追加するので取得しておく
            Dim entities As LogCollection = New LogCollection()
            ' The first pass reads the existing entries so that the rewrite keeps them; the second
            ' LogStream on the same file writes the merged list. Entries are appended without
            ' checking for duplicates, so a file downloaded twice is listed twice.
            Using sm As LogStream = New LogStream(fileName, dataModel.GetTemplateFullPath())
                sm.Read(entities)
            End Using
            ' 取得したトレンドデータファイルをLogEntityCollectionに追加して書込み
            Using sm As LogStream = New LogStream(fileName, dataModel.GetTemplateFullPath())
                For Each ftp_file In files
                    ' トレンドファイルの情報をlogにする
                    Dim entity As LogEntity = New LogEntity
                    ' FileName is stored relative to the backup folder with "/" separators:
                    ' "<backup folder>\trend\a.csv" becomes "trend/a.csv".
                    entity.FileName = ftp_file.LocalFileName.Replace(String.Concat(directory, "\"c), "").Replace(Path.DirectorySeparatorChar, "/"c)
                    entity.Size = ftp_file.Length
                    ' The size and last-write time come from the local copy on disk, not from the
                    ' remote listing.
                    entity.LastWriteDate = New System.IO.FileInfo(ftp_file.LocalFileName).LastWriteTime
                    entity.IsSuccess = True
                    ' IsRestore marks the entry so that RestoreTrendData and the restore-size
                    ' steps include it.
                    entity.IsRestore = True
                    entities.Add(entity)
                Next
                sm.Write(entities)
            End Using
        End Sub

        <InvokeAttribute("restore_trend_data")>
        Private Sub RestoreTrendData(ByVal args() As Object)
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' Runs only when the PointLog group is selected on the server.
            If (server.TruncateGroup And Midarel.Entity.TruncateGroup.PointLog) <> Midarel.Entity.TruncateGroup.PointLog Then
                ' サーバのトレンドデータが選択されていない場合は終了
                Return
            End If
            ' 復元フォルダからトレンドファイルのデータの取得
            Dim path As String = server.RestoreDirectory
            Dim fileName As String = IO.Path.Combine(path, "trend.txt")
            ' trend.txt is expected in RestoreDirectory; the restore needs both that file and the
            ' trend files it lists.
            If Not IO.File.Exists(fileName) Then
                ' バックアップファイルにトレンドファイルがなかったら何もしない
                Return
            End If
            Dim dataModel = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            ' FTPアップロードするトレンドデータのフルパス取得
            Dim entities As LogCollection = New LogCollection()
            Using sm As LogStream = New LogStream(fileName, dataModel.GetTemplateFullPath())
                sm.Read(entities)
            End Using
            Dim count As Decimal = 0
            Dim prev As String = String.Empty
            For Each entity As LogEntity In entities
                ' Entry names use "/" separators and are turned back into local paths under
                ' RestoreDirectory.
                Dim tredFile = IO.Path.Combine(path, entity.FileName.Replace("/", IO.Path.DirectorySeparatorChar))
                If Not IO.File.Exists(tredFile) Then
                    ' ファイルがバックアップデータに無かったら何もしない
                    Continue For
                End If
                OnProcessStateChange(ProcessState.valid, IO.Path.GetFileName(tredFile))
                If prev <> IO.Path.GetDirectoryName(tredFile) Then
                    ' The remote folder is the local folder with the restore root removed:
                    ' RestoreDirectory "C:\r" and file "C:\r\trend\a.csv" give "/trend".
                    Dim createpath = IO.Path.GetDirectoryName(tredFile).Replace(path, "").Replace(IO.Path.DirectorySeparatorChar, "/"c)
                    FtpClientHelper.MakeDirectoryRecursively(ftp, createpath)
                    prev = IO.Path.GetDirectoryName(tredFile)
                End If
                Dim value As FtpFile = Nothing
                ' ファイルがバックアップファイルにあるならアップロードする
                value = ftp.Put(tredFile, "/" & entity.FileName)
                count += value.Count
                Dim action = New ActionEntity()
                action.Request = entity.FileName
                OnActionExecution(server, action, Nothing)
            Next
            server.SetParameter("traffic", count)
            OnStatusChanged(ControlStatus.update, server)
            OnProcessStateChange(ProcessState.valid, String.Empty)
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient, Midarel.Entity.FileMappingEntity.FileIdentifier)</param>
        <InvokeAttribute("backup_size")>
        Private Sub GetBackupSize(ByVal args() As Object)
            ' Adds up the sizes of files directly inside each ";"-separated folder in args(3)
            ' whose mapping under args(4) has the Download flag, stores the sum as "size" and
            ' raises the size status. Subfolders are not entered.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim mode As String = CStr(args(3))
            Dim identifier As String = CStr(args(4))
            Dim size As Decimal = 0
            Dim map As FileMappingCollection = GetMappingCollection(identifier)
            ' mode ファイル群の取得
            For Each ptn As String In mode.Split(";"c)
                ConfirmCancel(server, Nothing)
                Dim request As String = String.Empty
                Select Case server.SystemType
                    ' Log and cmd ocs types list with "*" for every server type, unlike the
                    ' skip-aware variant below, which uses it only for Undefined.
                    Case SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                        request = "*"
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                        ftp.SetDirectory(ptn)
                End Select
                For Each entry As ListEntry In ftp.List(request, ptn, True)
                    If Not (entry.Type = EntryType.[file]) Then
                        Continue For
                    End If
                    ' The mapping key joins the folder text from args(3) with the name: "/log" and
                    ' "a.txt" give "/log/a.txt". A folder given with a trailing "/" would produce
                    ' "//" and miss its mapping.
                    Dim f = String.Format("{0}/{1}", ptn, entry.Name)
                    Dim m As FileMappingEntity = map.GetFileMapping(f)
                    If m IsNot Nothing AndAlso (m.FileOperation And FileOperation.Download) = FileOperation.Download Then
                        size += entry.Size
                    End If
                Next
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        <InvokeAttribute("specific_data_size")>
        Private Sub GetSpecificDataSize(ByVal args() As Object)
            ' For each selected group, adds the recursive size of every folder in its truncate
            ' entry, counting all files regardless of file mappings, so it can exceed what
            ' TruncateSpecificData would delete.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim action = CType(args(2), ActionEntity)
            Dim size As Decimal = 0
            Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
            Dim ftp_files As List(Of ListEntry) = New List(Of ListEntry)()
            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                Dim trunc As TruncateEntity = device.TruncateCollection.GetEntity(g)
                If trunc Is Nothing Then
                    Continue For
                End If
                For Each directory As String In trunc.Name.Split(";"c)
                    ' GetRemoteDirectorySize removes a trailing "*" itself, so "*"-marked folders
                    ' are passed as they are.
                    size += GetRemoteDirectorySize(server, ftp, directory, action)
                Next
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        <InvokeAttribute("restore_size")>
        Private Sub GetRestoreSize(ByVal args() As Object)
            ' Reports the restorable size from the archive's own log instead of from the server,
            ' adding Size for log entries flagged IsRestore. The archive is chosen as in
            ' RestoreManufacture, except that "update" is not a keyword here and becomes
            ' "update.zip".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            Dim size As Decimal = 0
            If String.Equals(directory, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                directory = IO.Path.GetFileName(_recentFileName)
                path = IO.Path.GetDirectoryName(_recentFileName)
            ElseIf String.Equals(directory, "shipping", StringComparison.InvariantCultureIgnoreCase) Then
                Dim versionManager = New VersionManager()
                versionManager.Load()
                Dim version = versionManager.GetVersion(server.SystemType, server.Version)
                ' 該当データが見つかればZipファイル特定
                If version IsNot Nothing Then
                    Dim versionFile = IO.Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), version.Path)
                    directory = IO.Path.GetFileName(versionFile)
                    path = IO.Path.GetDirectoryName(versionFile)
                End If
            ElseIf String.Equals(directory, "choice", StringComparison.InvariantCultureIgnoreCase) Then
                directory = "backup.zip"
                path = server.RestoreDirectory
            Else
                directory = directory & ".zip"
            End If

            ' 比較ファイル群の取得
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = path
            manager.ZipFileName = directory
            manager.Password = file
            manager.Server = server
            manager.Load(assemble)
            ' GetLog reads the log stored in the archive; no FTP traffic happens in this step.
            Dim log As LogCollection = manager.GetLog()
            For Each entity As LogEntity In log
                If entity.IsRestore Then
                    size += entity.Size
                End If
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        <InvokeAttribute("restore_specific_size")>
        Private Sub GetRestoreSpecificSize(ByVal args() As Object)
            ' Calls GetRestoreSize once for each selected group; every call overwrites "size" and
            ' raises its own size status, so the parameter ends up holding the last group's size.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                Me.GetRestoreSize(New Object() {args(0), args(1), args(2), args(3), key})
            Next
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient)</param>
        <InvokeAttribute("history_size")>
        Private Sub GetSettingHistorySize(ByVal args() As Object)
            ' 送信元サーバ情報の取得
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' FTP操作オブジェクトの取得
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' Walks the same folders as BackupSettingHistory but only lists them and adds up
            ' sizes. When the target folder is not found it returns without setting "size", so any
            ' earlier value stays.
            Dim action As Scripts.ActionEntity = CType(args(2), Scripts.ActionEntity)
            ' 引数分割
            Dim tokens() As String = CStr(args(3)).Split("/"c) ' (Path, Sub, Target, Assemble, Password)
            Dim mode As String = CStr(args(4))
            Dim directory As String = CStr(args(5))

            If server.SystemType = SystemTypes.tfm_Linux_client Then
                ftp.SetDirectory("/")
                ftp.SetDirectory(tokens(1))
            End If
            ' 履歴ディレクトリ群の取得
            Dim hits As Boolean = False
            ' The target folder must appear under the base folder with a name ending in tokens(2),
            ' compared without regard to case, as in BackupSettingHistory.
            Dim list As Listing = ftp.List(mode, tokens(1), False)
            For Each e As ListEntry In list
                If e.Name.EndsWith(tokens(2), StringComparison.InvariantCultureIgnoreCase) Then
                    hits = True
                    Exit For
                End If
            Next
            If Not hits Then
                Return
            End If
            ' バックアップ対象ファイル群の取得
            Dim size As Decimal = 0
            If server.SystemType = SystemTypes.tfm_Linux_client Then
                ftp.SetDirectory(String.Format("/{0}/{1}", tokens(1), tokens(2)))
            End If
            Dim lists As Listing = ftp.List(mode, String.Format("/{0}/{1}", tokens(1), tokens(2)), True)
            For Each entry As ListEntry In lists
                If Not entry.Type = EntryType.directory Then
                    Continue For
                End If
                ' 日付ディレクトリ
                If String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Continue For
                End If
                Dim p = String.Format("{0}/{1}", entry.Path, entry.Name)
                If server.SystemType = SystemTypes.tfm_Linux_client Then
                    ftp.SetDirectory(p)
                End If
                ' Every entry in a dated folder adds its Size, whatever its type.
                For Each ftp_file As ListEntry In ftp.List(String.Empty, p, True)
                    size += ftp_file.Size
                Next
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        <InvokeAttribute("trend_size")>
        Private Sub GetTrendSize(ByVal args() As Object)
            ' Adds up the sizes of files under args(3), and of files one level of subfolders
            ' deeper, whose mapping under args(5) has the Overwrite flag, not the Download flag.
            ' Every entry seen raises a progress line showing path, name and size, followed by a
            ' cancel check.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim action As ActionEntity = CType(args(2), ActionEntity)
            Dim path As String = Convert.ToString(args(3))
            Dim mode As String = Convert.ToString(args(4))
            Dim identifier As String = Convert.ToString(args(5))
            Dim map As FileMappingCollection = GetMappingCollection(identifier)
            If server.SystemType = SystemTypes.tfm_Linux_client Then
                ftp.SetDirectory("/")
                ftp.SetDirectory(path)
            End If
            Dim size As Decimal = 0
            For Each entry As ListEntry In ftp.List(mode, path, True)
                Dim progress As ActionEntity = New ActionEntity()
                progress.Request = String.Format("{0}/{1} {2}", entry.Path, entry.Name, entry.Size)
                OnActionExecution(server, progress, Nothing)
                ConfirmCancel(server, Nothing)
                If entry.Type = EntryType.[file] Then
                    ' configを見て取得する場合と取得せず上書きファイルを作る場合
                    Dim m As FileMappingEntity = map.GetFileMapping(String.Format("{0}/{1}", path, entry.Name))
                    If m IsNot Nothing AndAlso (m.FileOperation And FileOperation.Overwrite) = FileOperation.Overwrite Then
                        size += entry.Size
                    End If
                ElseIf entry.Type = EntryType.directory Then
                    If String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                        Continue For
                    End If
                    Dim p = String.Format("{0}/{1}", entry.Path, entry.Name)
                    If server.SystemType = SystemTypes.tfm_Linux_client Then
                        ftp.SetDirectory(p)
                    End If
                    For Each ftp_file As ListEntry In ftp.List(String.Empty, p, True)
                        progress = New ActionEntity()
                        progress.Request = String.Format("{0}/{1} {2}", ftp_file.Path, ftp_file.Name, ftp_file.Size)
                        OnActionExecution(server, progress, Nothing)
                        ConfirmCancel(server, Nothing)

                        Dim m As FileMappingEntity = map.GetFileMapping(String.Format("{0}/{1}", p, ftp_file.Name))
                        If m IsNot Nothing AndAlso (m.FileOperation And FileOperation.Overwrite) = FileOperation.Overwrite Then
                            size += ftp_file.Size
                        End If
                    Next
                End If
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        Private Function GetRemoteDirectorySize(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal path As String, ByVal action As ActionEntity) As Decimal
            Dim size As Decimal = 0
            If path.Length > 1 AndAlso path.EndsWith("*") Then
                path = path.Substring(0, path.Length - 1)
            End If
            If path.Length > 1 AndAlso path.EndsWith("/") Then
                path = path.Substring(0, path.Length - 1)
            End If
            Dim request As String = String.Empty
            Select Case server.SystemType
                Case SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                    Select Case server.ServerType
                        Case ServerTypes.Undefined
                            request = "*"
                        Case ServerTypes.Standalone
                    End Select
                Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                    ftp.SetDirectory(path)
            End Select
            Try
                Dim lists As Listing = ftp.List(request, path, True)
                For Each entry As ListEntry In lists
                    If entry.Type = EntryType.[file] Then
                        size += entry.Size
                    ElseIf entry.Type = EntryType.directory AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                        ' Subfolders are walked as entry.Path + "/" + name, with dot-only names
                        ' left out so the recursion never re-enters "." or "..".
                        size += GetRemoteDirectorySize(server, ftp, String.Format("{0}/{1}", entry.Path, entry.Name), action)
                    End If
                Next
            Catch ex As ProtocolException
                If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Throw New ScriptException(action, ex)
                End If
            End Try
            Return size
        End Function

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient)</param>
        <InvokeAttribute("backup_size_skipdir")>
        Private Sub GetBackupSizeDirectorySkip(ByVal args() As Object)
            ' 送信元サーバ情報の取得
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' FTP操作オブジェクトの取得
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' 引数の中から対象のディレクトリ群取得
            Dim mode As String = CStr(args(3))
            ' Works like GetBackupSize but tolerates listing errors: with args(5) "SKIP" a failing
            ' folder raises a progress line and is passed over, and otherwise the error
            ' propagates. The "*" pattern is used only for Undefined log and cmd ocs servers.
            Dim identifier As String = CStr(args(4))
            Dim skipmode As String = If(args.Length > 5, args(5).ToString(), String.Empty)
            Dim size As Decimal = 0
            Dim map As FileMappingCollection = GetMappingCollection(identifier)
            ' mode ファイル群の取得
            For Each ptn As String In mode.Split(";"c)
                ConfirmCancel(server, Nothing)
                Dim request As String = String.Empty
                Select Case server.SystemType
                    Case SystemTypes.log_ocs_server, SystemTypes.cmd_ocs_server
                        Select Case server.ServerType
                            Case ServerTypes.Undefined
                                request = "*"
                            Case ServerTypes.Standalone
                        End Select
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                        ftp.SetDirectory(ptn)
                End Select

                ' 対象ディレクトリが存在しない場合(予測外)
                Dim [error] As Boolean = False
                Dim lists As Listing = Nothing
                Try
                    lists = ftp.List(request, ptn, True)
                Catch ex As ProtocolException
                    [error] = True
                    ' Because [error] is True, the test passes only when skipmode is "SKIP" in any
                    ' case.
                    If [error] = String.Equals("SKIP", skipmode, StringComparison.OrdinalIgnoreCase) Then
                        OnActionExecution(server, New ActionEntity() With { _
                            .Request = String.Format("SKIP DIRECTORY : {0} [{1}]", ptn, ex.Message)
                        }, Nothing)
                        ' SKIP設定ならデバイスログ抽出では例外発生しない
                        Continue For
                    End If
                    Throw
                End Try

                ' サイズ取得
                For Each entry As ListEntry In lists
                    If Not (entry.Type = EntryType.[file]) Then
                        Continue For
                    End If
                    Dim f = String.Format("{0}/{1}", ptn, entry.Name)
                    Dim m As FileMappingEntity = map.GetFileMapping(f)
                    If m IsNot Nothing AndAlso (m.FileOperation And FileOperation.Download) = FileOperation.Download Then
                        size += entry.Size
                    End If
                Next
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        <InvokeAttribute("restore_size_fix")>
        Private Sub GetRestoreSizeFix(ByVal args() As Object)
            ' Works like GetRestoreSize but resolves the archive through TryGetZipFileName; when
            ' the archive is missing it returns without setting "size".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = _workDirectory
            Dim directory As String = CStr(args(3)).Split("/"c)(0)
            Dim file As String = CStr(args(3)).Split("/"c)(1)
            Dim assemble As String = CStr(args(4))
            Dim size As Decimal = 0

            If Not TryGetZipFileName(server, directory, path) Then
                ' UI等の単独アップロードの場合は解析対象外(Rom)
                Return
            End If
            ' 比較ファイル群の取得
            Dim manager As ManufactureManager = New ManufactureManager()
            manager.WorkDirectory = path
            manager.ZipFileName = directory
            manager.Password = file
            manager.Server = server
            manager.Load(assemble)
            Dim log As LogCollection = manager.GetLog()
            For Each entity As LogEntity In log
                If entity.IsRestore Then
                    size += entity.Size
                End If
            Next
            server.SetParameter("size", size)
            OnStatusChanged(ControlStatus.size, server)
        End Sub

        <InvokeAttribute("restore_specific_size_fix")>
        Private Sub GetRestoreSpecificSizeFix(ByVal args() As Object)
            ' Calls GetRestoreSizeFix once for each selected group; each call overwrites "size",
            ' so the last group's value remains.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            For Each g As Midarel.Entity.TruncateGroup In [Enum].GetValues(GetType(Midarel.Entity.TruncateGroup))
                If (server.TruncateGroup And g) <> g OrElse g = Midarel.Entity.TruncateGroup.None Then
                    Continue For
                End If
                Dim o As Object = ValueAttribute.GetValueAttribute(g)
                Dim key As String = o.ToString()
                Me.GetRestoreSizeFix(New Object() {args(0), args(1), args(2), args(3), key})
            Next
        End Sub

        <InvokeAttribute("confirm_upgrade_version")>
        Private Sub ConfirmUpgradeVersion(ByVal args() As Object)
            ' Here the archive spec "name/password" comes from args(2), not args(3). Validation
            ' runs only when the archive holds version.txt; without it nothing is checked and the
            ' step passes.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = server.RestoreDirectory
            Dim directory2 As String = CStr(args(2)).Split("/"c)(0)
            Dim file2 As String = CStr(args(2)).Split("/"c)(1)
            Using Zip As ZipStream = New ZipStream(Path.Combine(directory, String.Concat(directory2, ".zip")), file2)
                If Zip.Read("version.txt") > 0 Then
                    Dim dataModel As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Dim soft As ServerEntity = New ServerEntity()
                    Using sm As VersionStream = New VersionStream(Zip.BaseStream, dataModel.GetTemplateFullPath())
                        sm.Read(soft)
                    End Using
                    VersionValidator.Validate(server, soft, True)
                End If
            End Using
        End Sub

        <InvokeAttribute("confirm_upgrade_version_main")>
        Private Sub ConfirmUpgradeVersionMainOnly(ByVal args() As Object)
            ' Works like ConfirmUpgradeVersion, but the UI, Web and EM versions read from the
            ' archive are set to empty strings before VersionValidator sees them.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = server.RestoreDirectory
            Dim directory2 As String = CStr(args(2)).Split("/"c)(0)
            Dim file2 As String = CStr(args(2)).Split("/"c)(1)
            Using Zip As ZipStream = New ZipStream(Path.Combine(directory, String.Concat(directory2, ".zip")), file2)
                If Zip.Read("version.txt") > 0 Then
                    Dim dataModel As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Dim soft As ServerEntity = New ServerEntity()
                    Using sm As VersionStream = New VersionStream(Zip.BaseStream, dataModel.GetTemplateFullPath())
                        sm.Read(soft)
                    End Using
                    soft.UIVersion = String.Empty
                    soft.WebVersion = String.Empty
                    soft.EMVersion = String.Empty
                    VersionValidator.Validate(server, soft, True)
                End If
            End Using
        End Sub

        <InvokeAttribute("get_rom_version")>
        Private Sub GetRomVersion(ByVal args() As Object)
            ' Builds a short "ROM:<version>" text from the lines in args(1) and lets
            ' UpgradeManager.GetVersion turn it into key/value pairs, then stores each value that
            ' is not empty in the parameter bag. A line "<VERSION> 1.2.3" becomes "ROM:1.2.3".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim lsmdata As String = CStr(args(1))
            Using stream As MemoryStream = New MemoryStream()
                Dim writer As StreamWriter = New StreamWriter(stream)
                ' Splitting on both CR and LF leaves empty strings between CRLF pairs; they fail
                ' StartsWith and are skipped.
                Dim lines() As String = lsmdata.Split(ControlChars.NewLine.ToCharArray())
                For Each line As String In lines
                    If line.StartsWith("<VERSION>", StringComparison.InvariantCultureIgnoreCase) Then
                        ' Split(" ")(1) takes the second space-separated word, so a "<VERSION>"
                        ' line without a space fails here.
                        writer.WriteLine(String.Format("ROM:{0}", line.Split(" "c)(1)))
                        writer.Flush()
                    End If
                Next
                ' Rewinds the buffer so that GetVersion reads what was just written.
                stream.Seek(0, SeekOrigin.Begin)
                Dim manager As UpgradeManager = New UpgradeManager()
                Dim versions As IDictionary = manager.GetVersion(stream)
                For Each keyForeach In versions.Keys
                    Dim key As String = CStr(keyForeach)
                    ' Values that are Nothing or empty are not stored, so parameters set earlier
                    ' keep their values.
                    If Not String.IsNullOrEmpty(CStr(versions(key))) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using
        End Sub

        <InvokeAttribute("get_web_version")>
        Private Sub GetWebVersion(ByVal args() As Object)
            ' Every slot from 2 on must hold an FtpFile array. The first completed download among
            ' them is read, and each " * " header in its first four lines is rewritten as
            ' "WEB:<first word>", so " * 2.1.0 release" gives "WEB:2.1.0".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftps As List(Of FtpFile) = New List(Of FtpFile)()
            For i As Integer = 2 To args.Length - 1
                ftps.AddRange(CType(args(i), FtpFile()))
            Next
            Dim ftp As FtpFile = Nothing
            For Each entity As FtpFile In ftps
                If entity.Status = FtpFileStatus.Complete Then
                    ftp = entity
                    Exit For
                End If
            Next
            Dim lines As List(Of String) = New List(Of String)()
            ' If no download completed, ftp is still Nothing at this point and building the reader
            ' fails.
            Using reader As StreamReader = New StreamReader(ftp.LocalStream)
                While Not reader.EndOfStream AndAlso lines.Count <= 3
                    lines.Add(reader.ReadLine())
                End While
            End Using
            Using ms As MemoryStream = New MemoryStream()
                Dim writer As StreamWriter = New StreamWriter(ms)
                For Each line As String In lines
                    If line.StartsWith(" * ", StringComparison.InvariantCultureIgnoreCase) Then
                        writer.WriteLine(String.Format("WEB:{0}", line.Replace(" * ", "").Split(" "c)(0)))
                        writer.Flush()
                    End If
                Next
                ms.Seek(0, SeekOrigin.Begin)
                Dim manager As UpgradeManager = New UpgradeManager()
                Dim versions As IDictionary = manager.GetVersion(ms)
                For Each keyForeach In versions.Keys
                    Dim key As String = CStr(keyForeach)
                    If Not String.IsNullOrEmpty(CStr(versions(key))) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using
        End Sub

        <InvokeAttribute("get_tsc_ct_version_exe")>
        Private Sub GetTscCtVersionFromExe(ByVal args() As Object)
            ' Downloads args(3) to a temporary file, reads ProductVersion from the file's version
            ' resource and stores it under args(4). A 550 reply stores nothing, and the temporary
            ' file is deleted in every case.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim file As String = args(3).ToString()
            Dim key As String = args(4).ToString()
            Dim temp As String = IO.Path.GetTempFileName()
            Try
                Dim ftp_file As FtpFile = ftp.[Get](file, temp)
                Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(temp)
                server.SetParameter(key, version.ProductVersion)
            Catch ex As ProtocolException
                If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim action As Scripts.ActionEntity = CType(args(2), Scripts.ActionEntity)
                    Throw New ScriptException(action, ex)
                End If
            Finally
                IO.File.Delete(temp)
            End Try
        End Sub

        <InvokeAttribute("verify_server_logfile")>
        Private Sub VerifyServerLogFile(ByVal args() As Object)
            ' Fails the action only when the folder args(3) holds files matching args(4) and files
            ' matching args(5) at the same time; either kind alone passes.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim action As ActionEntity = CType(args(2), ActionEntity)
            Dim path As String = CStr(args(3))
            Dim file As String = CStr(args(4))
            Dim wrong As String = CStr(args(5))
            Dim current As Integer = ftp.List(file, path, True).Count
            Dim defect As Integer = ftp.List(wrong, path, True).Count
            If current > 0 AndAlso defect > 0 Then
                Throw New ScriptException(action)
            End If
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient)</param>
        <InvokeAttribute("get_bac_version_log")>
        Private Sub GetBacVersionFromLog(ByVal args() As Object)
            ' Takes the first downloaded file whose remote name ends with args(1), compared
            ' without regard to case, and passes it to ExtractVersionFromLog with an empty key;
            ' when no file matches, nothing is set.
            Dim server As ServerEntity = CType(args(0), ServerEntity)

            Dim ftps As List(Of FtpFile) = New List(Of FtpFile)()
            For i As Integer = 2 To args.Length - 1
                ftps.AddRange(CType(args(i), FtpFile()))
            Next

            Dim logFile As FtpFile = Nothing
            For Each file As FtpFile In ftps
                If file.RemoteFileName.EndsWith(args(1).ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                    logFile = file
                    Exit For
                End If
            Next
            If logFile Is Nothing Then
                Return
            End If

            ExtractVersionFromLog(logFile, server, "")
        End Sub

        <InvokeAttribute("get_bac_latest_version_log")>
        Private Sub GetBacLatestVersionFromLog(ByVal args() As Object)
            ' Lists the files matching args(4) in args(3), picks the newest by parsed timestamp,
            ' downloads it into memory and extracts versions from it, using args(5) as the key for
            ' software-start lines when that slot is given.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim path As String = CStr(args(3))
            Dim pattern As String = CStr(args(4))
            Dim lists As Listing = ftp.List(pattern, path, True)
            ' The listing is copied into a List so that it can be sorted with
            ' CompareEntryTimeStamp.
            Dim filteredList As List(Of ListEntry) = New List(Of ListEntry)()
            For Each listentry As ListEntry In lists
                filteredList.Add(listentry)
            Next
            If filteredList.Count = 0 Then
                ' すべてフィルタされました。
                Return
            End If
            ' 最新のみにします。
            filteredList.Sort(AddressOf CompareEntryTimeStamp)
            ' The sort is ascending, so the last element is the newest entry.
            Dim targetlog As ListEntry = filteredList(filteredList.Count - 1)

            ' Absolute names are used as they are, and other names are joined to their listing
            ' path without a separator, so that path must end with "/".
            Dim targetpath As String = If(targetlog.Name.StartsWith("/"), targetlog.Name, targetlog.Path & targetlog.Name)
            Dim logFile As FtpFile = ftp.[Get](targetpath, New IO.MemoryStream())
            Dim specificKey As String = If(args.Length > 5, CStr(args(5)), "")
            ExtractVersionFromLog(logFile, server, specificKey)
        End Sub

        ''' <summary>
        ''' Orders entries by parsed time and then by name, ignoring case, so that equal stamps
        ''' still sort in a fixed order; the newest entry ends up last.
        ''' </summary>
        Private Shared Function CompareEntryTimeStamp(ByVal x As ListEntry, ByVal y As ListEntry) As Integer
            Dim retval As Integer = DateTime.Compare(ConvertTimeStamp(x.TimeStamp), ConvertTimeStamp(y.TimeStamp))
            If retval = 0 Then
                retval = [String].Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase)
            End If
            Return retval
        End Function

        ''' <summary>
        ''' Parses listing stamps of the forms "Mon dd HH:mm" and "Mon dd yyyy": the last space
        ''' separates the date from the time-or-year part. A stamp ending in "08:15" adds 8 hours
        ''' and 15 minutes to the parsed day, while one ending in a four-digit year builds that year
        ''' with the parsed month and day.
        ''' </summary>
        Private Shared Function ConvertTimeStamp(ByVal timeStamp As String) As DateTime
            Dim index As Integer = timeStamp.LastIndexOf(" "c)
            Dim datepart As String = timeStamp.Substring(0, index).Trim()
            Dim timepart As String = timeStamp.Substring(index + 1)
            ' When the date part has no year, Parse uses the current year, and a date more than a
            ' day ahead of today is moved back a year. The year branch below replaces it.
            Dim returndt As DateTime = DateTime.Parse(datepart, CultureInfo.InvariantCulture)
            ' A time separator in the last part selects the time-of-day form; otherwise the last
            ' part must be an integer year, or Integer.Parse throws.
            If timepart.Contains(CultureInfo.InvariantCulture.DateTimeFormat.TimeSeparator) Then
                Dim time As DateTime = DateTime.Parse(timepart, CultureInfo.InvariantCulture)
                Dim stamp As DateTime = returndt.AddHours(time.Hour).AddMinutes(time.Minute)
                If returndt > DateTime.Today.AddDays(1) Then stamp = stamp.AddYears(-1)
                Return stamp
            End If

            Dim year As Integer = Integer.Parse(timepart, CultureInfo.InvariantCulture)
            ' The year form carries no time of day, so such entries sort at midnight of their day.
            Return New DateTime(year, returndt.Month, returndt.Day)
        End Function

        ''' <summary>
        ''' Scans the whole log for three marker phrases, rewrites each matching line as a
        ''' "key:version" line, and then parses those lines with UpgradeManager according to the
        ''' system type, storing each result that is not empty in the parameter bag. Software-start
        ''' lines use specificKey as their key, so an empty key gives lines of the form ":version".
        ''' </summary>
        Private Sub ExtractVersionFromLog(ByVal file As FtpFile, ByVal server As ServerEntity, Optional ByVal specificKey As String = "")
            ' 特定の行だけ読み出す
            Dim matchLines As List(Of String) = New List(Of String)()
            Dim warmStart = "Application start"
            Dim initial = "BACnet library initialize"
            Dim software_Start = "Software start"
            ' Rewinds the downloaded stream so that the scan starts at the top however far it was
            ' read before.
            file.LocalStream.Seek(0, SeekOrigin.Begin)
            Using reader As StreamReader = New StreamReader(file.LocalStream)
                While Not reader.EndOfStream
                    Dim logline As String = reader.ReadLine()
                    ' OdCs3.log
                    ' 17:10:46:461,MSG2028,Software Start,OdCs3 VER1.03.01 Program start up
                    ' 17:10:46:461,MSG2038,Application start,Control object conception/destruction Ver1.02.07
                    ' 17:10:46:742,MSG2029,Application start,Communication IO manager Ver1.02.14
                    ' 17:10:46:742,MSG2039,Application start,Communication IO manager Ver1.02.14
                    ' 17:10:46:883,MSG2048,Warm start version,Ver.04.02.18-503 07/31/2012 22:22:04
                    ' 17:10:46:883,MSG2030,Application start,Application start
                    ' 17:10:50:492,MSG2030,BACnet library initialize,Ver.1.02.02
                    If logline.IndexOf(warmStart, StringComparison.InvariantCultureIgnoreCase) > -1 _
                        OrElse logline.IndexOf(initial, StringComparison.InvariantCultureIgnoreCase) > -1 _
                        OrElse logline.IndexOf(software_Start, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                        matchLines.Add(logline)
                    End If
                End While
            End Using
            Dim uManager As UpgradeManager = New UpgradeManager()
            Using ms As MemoryStream = New MemoryStream()
                Dim writer = New StreamWriter(ms)
                For Each line As String In matchLines
                    ' Lines are split on commas; in the sample lines above the fields are time,
                    ' message id, phrase and text, in that order.
                    Dim tokens() As String = line.Split(","c)
                    ' A phrase starting with "Application start" maps to GetBACnetAacKey: "Warm
                    ' Start Ver" is removed from the text and everything from the first "-" on is
                    ' dropped, so "Warm Start Ver04.02.18-503 x" gives "04.02.18".
                    If tokens(2).StartsWith(warmStart, StringComparison.InvariantCultureIgnoreCase) Then
                        ' "17:10:46:883,MSG2048,Warm start version,Ver.04.02.18-503 07/31/2012 22:22:04"
                        Dim m = tokens(3).Replace("Warm Start Ver", String.Empty)
                        Dim si = m.IndexOf("-", StringComparison.InvariantCultureIgnoreCase)
                        If si > -1 Then
                            m = m.Substring(0, si)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", uManager.GetBACnetAacKey, m))
                        writer.Flush()
                    ElseIf tokens(2).StartsWith(initial, StringComparison.InvariantCultureIgnoreCase) Then
                        ' "17:10:50:492,MSG2030,BACnet library initialize,Ver.1.02.02"
                        Dim m = tokens(3).Replace("Ver", String.Empty)
                        Dim si = m.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If si > -1 Then
                            m = m.Substring(0, si)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", uManager.GetBACnetLibKey, m))
                        writer.Flush()
                    ElseIf tokens(2).StartsWith(software_Start, StringComparison.InvariantCultureIgnoreCase) Then
                        ' '17:10:46:461,MSG2028,Software Start,OdCs3 VER1.03.01 Program start up'
                        Dim m = tokens(3)
                        ' "VER" is matched case-sensitively; "X VER1.03.01 Program start up"
                        ' becomes "1.03.01 Program start up" after TrimStart and "1.03.01" after
                        ' the cut at the first space.
                        Dim vi = m.IndexOf("VER", StringComparison.Ordinal)
                        If vi > -1 Then
                            m = m.Substring(vi + 3).TrimStart()
                        End If
                        Dim si = m.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If si > -1 Then
                            m = m.Substring(0, si)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", specificKey, m))
                        writer.Flush()
                    ElseIf tokens(1).StartsWith(software_Start, StringComparison.InvariantCultureIgnoreCase) Then
                        ' 'MSG2029,Software Start,mmsgw VER1.01.06 Program start up'
                        Dim m = tokens(2)
                        Dim vi = m.IndexOf("VER", StringComparison.Ordinal)
                        If vi > -1 Then
                            m = m.Substring(vi + 3).TrimStart()
                        End If
                        Dim si = m.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If si > -1 Then
                            m = m.Substring(0, si)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", specificKey, m))
                        writer.Flush()
                    End If
                Next

                ms.Seek(0, SeekOrigin.Begin)
                Dim versions As IDictionary = Nothing
                ' Only the tph Linux server and the two chiller types produce a dictionary; for
                ' any other system type versions stays Nothing.
                Select Case server.SystemType
                    Case SystemTypes.tph_Linux_server
                        versions = uManager.GetBacVersion(server.ServerType, ms)
                    Case SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                        versions = uManager.GetChillerVersion(ms)
                End Select

                For Each keyForeach In versions.Keys
                    Dim key As String = CStr(keyForeach)
                    If Not String.IsNullOrEmpty(versions(key).ToString()) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using
        End Sub

        <InvokeAttribute("get_bac_version_pid")>
        Private Sub GetBacVersionFromPid(ByVal args() As Object)
            ' Finds the downloaded file whose name ends with args(1), reads up to four lines,
            ' keeps the lines that start with args(1) and rewrites each one as "key:version" after
            ' removing "<target>.Ver". With target "svc.pid", the line "svc.pid.Ver1.2" becomes
            ' "svc.pid:1.2".
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftps As List(Of FtpFile) = New List(Of FtpFile)()
            For i As Integer = 2 To args.Length - 1
                ftps.AddRange(CType(args(i), FtpFile()))
            Next
            Dim logFile As FtpFile = Nothing
            For Each file As FtpFile In ftps
                If file.RemoteFileName.EndsWith(args(1).ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                    logFile = file
                    Exit For
                End If
            Next
            Dim listLines As List(Of String) = New List(Of String)()
            ' logFile stays Nothing when no name matches, and building the reader then fails.
            Using reader As StreamReader = New StreamReader(logFile.LocalStream)
                While Not reader.EndOfStream AndAlso listLines.Count <= 3
                    listLines.Add(reader.ReadLine())
                End While
            End Using
            Dim manager As UpgradeManager = New UpgradeManager()
            Dim target As String = args(1).ToString()
            Dim key As String = target
            ' The key becomes GetBACnetAacKey or GetMmsGwKey when the target name starts with
            ' either one, ignoring case; otherwise the target name itself is the key.
            If key.StartsWith(manager.GetBACnetAacKey, StringComparison.OrdinalIgnoreCase) Then
                key = manager.GetBACnetAacKey
            ElseIf key.StartsWith(manager.GetMmsGwKey, StringComparison.OrdinalIgnoreCase) Then
                key = manager.GetMmsGwKey
            End If

            Using ms As MemoryStream = New MemoryStream()
                Dim writer As StreamWriter = New StreamWriter(ms)
                For Each line As String In listLines
                    If line.StartsWith(target, StringComparison.InvariantCultureIgnoreCase) Then
                        writer.WriteLine(String.Format("{0}:{1}", key, line.Replace(String.Format("{0}.Ver", target), String.Empty)))
                        writer.Flush()
                    End If
                Next
                ms.Seek(0, SeekOrigin.Begin)
                Dim versions As IDictionary = manager.GetBacVersion(server.ServerType, ms)
                For Each keyForeach In versions.Keys
                    Dim keyName As String = CStr(keyForeach)
                    If Not String.IsNullOrEmpty(versions(keyName).ToString()) Then
                        server.SetParameter(keyName, versions(keyName))
                    End If
                Next
            End Using
        End Sub

        <InvokeAttribute("compare_upgrade_version")>
        Private Sub CompareUpgradeVersion(ByVal args() As Object)
            ' Compares the versions listed in upgrade.txt inside the archive args(2)
            ' ("name/password") with the server's current parameters and records which components
            ' need upgrading. The parser and the set of component keys depend on the system type.
            ' When the archive has no upgrade.txt, no parameter is written and earlier results
            ' stay.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = server.RestoreDirectory
            Dim archiveName As String = CStr(args(2)).Split("/"c)(0)
            Dim archiveFile As String = CStr(args(2)).Split("/"c)(1)
            Dim destinations As Dictionary(Of String, String) = Nothing
            Using Zip As ZipStream = New ZipStream(Path.Combine(directory, String.Concat(archiveName, ".zip")), archiveFile)
                If Zip.Read("upgrade.txt") > 0 Then
                    Select Case server.SystemType
                        Case SystemTypes.cmd_ocs_server
                            destinations = (New UpgradeManager()).GetTscCtVersion(Zip.BaseStream)
                        Case SystemTypes.tph_Linux_server
                            destinations = (New UpgradeManager()).GetBacVersion(server.ServerType, Zip.BaseStream)
                        Case SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                            destinations = (New UpgradeManager()).GetChillerVersion(Zip.BaseStream)
                        Case Else
                            destinations = (New UpgradeManager()).GetVersion(Zip.BaseStream)
                    End Select
                End If
            End Using
            If Not destinations Is Nothing Then
                Dim currents As Dictionary(Of String, String) = New Dictionary(Of String, String)()
                For Each key As String In destinations.Keys
                    ' A current value missing from the parameter bag counts as an empty string.
                    currents.Add(key, If(server.GetParameter(key), "").ToString())
                Next
                Dim result As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
                Dim manager As UpgradeManager = New UpgradeManager()
                ' args(3) "?MAJOR" in any case calls ValidateMajorVersion before any comparison is
                ' made.
                Dim majorMode As Boolean = args.Length > 3 AndAlso args(3).ToString().Equals("?MAJOR", StringComparison.OrdinalIgnoreCase)
                If majorMode Then
                    manager.ValidateMajorVersion(currents, destinations)
                End If
                ' Compares only keys whose target version is not empty; every key passed to it
                ' must be present in destinations, because it is read by indexer.
                Dim method As Action(Of String) = Sub(key As String)
                                                      If Not String.IsNullOrEmpty(destinations(key)) Then
                                                          result.Add(key, manager.CompareTargetVersion(key, currents, destinations))
                                                      End If
                                                  End Sub
                Select Case server.SystemType
                    Case SystemTypes.cmd_ocs_server
                        method(manager.GetAmtcServiceKey)
                        method(manager.GetAmtcUiKey)
                        method(manager.GetAmtcWebBaseKey)
                        method(manager.GetAmtcEnergyMonitorKey)
                    Case SystemTypes.tph_Linux_server
                        If server.ServerType = ServerTypes.bac_ess_bact Then
                            method(manager.GetBACnetAacKey)
                            method(manager.GetBACnetLibKey)
                            method(manager.GetBACnetConfigBuilder)
                            method(manager.GetBACnetMACS)
                        ElseIf server.ServerType = ServerTypes.bac_ess_mmsgw Then
                            method(manager.GetBACnetAacKey)
                            method(manager.GetBACnetLibKey)
                            method(manager.GetBACnetMACS)
                            method(manager.GetBACnetSystemManager)
                        Else
                            method(manager.GetBACnetAacKey)
                            method(manager.GetMmsGwKey)
                            method(manager.GetBACnetLibKey)
                        End If
                    Case SystemTypes.chl_Linux_server, SystemTypes.chl_Linux_client
                        method(manager.GetChillerSIRM)
                        method(manager.GetChillerMACS)
                        method(manager.GetChillerSystemManager)
                    Case Else
                        method(manager.GetRomKey())
                        method(manager.GetWebKey())

                End Select
                ' Keys with a positive result are removed, a zero result sets SameVersion, and
                ' negative results stay. For example, results {ROM: 0, WEB: -1, X: 1} leave
                ' UpgradeKeys ROM and WEB, with SameVersion True and Unnecessary False. The keys
                ' are copied first so that Remove is safe during the loop.
                Dim sameVersion As Boolean = False
                For Each key As String In New List(Of String)(result.Keys)
                    Dim v As Integer = result(key)
                    If v >= 0 Then
                        If v = 0 Then
                            sameVersion = True
                        ElseIf v > 0 Then
                            result.Remove(key)
                        End If
                    End If
                Next
                ' Unnecessary is True when no key is left, including the case where no key was
                ' compared at all.
                server.SetParameter("Unnecessary", result.Count = 0)
                server.SetParameter("SameVersion", sameVersion)
                server.SetParameter("UpgradeKeys", New List(Of String)(result.Keys))
                Dim bluePrint As Dictionary(Of String, String()) = New Dictionary(Of String, String())()
                For Each key As String In New List(Of String)(result.Keys)
                    ' "Upgrades" maps each remaining key to a pair of {current, target} versions.
                    bluePrint.Add(key, New String() {currents(key), destinations(key)})
                Next
                server.SetParameter("Upgrades", bluePrint)
            End If
        End Sub

        <InvokeAttribute("check_upgrade_version")>
        Private Sub CheckUpgradeVersion(ByVal args() As Object)
            ' Reads the flags left by CompareUpgradeVersion. "Unnecessary" cancels the action
            ' outright, while "SameVersion" asks listeners through OnActionExecuting and cancels
            ' only if Cancel comes back True. A missing flag counts as False.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim action As ActionEntity = CType(args(1), ActionEntity)
            Dim flag As Object = server.GetParameter("Unnecessary")
            If CBool(If(flag, False)) Then
                Throw New ActionCancelException(action)
            End If
            flag = server.GetParameter("SameVersion")
            If CBool(If(flag, False)) Then
                Dim cancel As ActionCancelEventArgs = New ActionCancelEventArgs(server, action, False)
                OnActionExecuting(cancel)
                If cancel.Cancel Then
                    OnProcessStateChange(ProcessState.change)
                    Throw New ActionCancelException(action)
                End If
            End If
        End Sub

        ''' <summary>アクションコレクションにスキップを行う</summary>
        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, PSC.Framework.Net.Scripts.ActionEntity, PSC.Framework.Net.Scripts.ActionCollection, 現アクションインデックス, Upgradeキー)</param>
        <InvokeAttribute("skip_collection")>
        Private Sub SkipCollection(ByVal args() As Object)
            ' When the key in args(4) is not among "UpgradeKeys", or that parameter is missing,
            ' clears Identifier and sets Service to none on each following action up to, but not
            ' including, the next EndFile block. From index 3 with EndFile at index 7, actions 4
            ' to 6 are cleared; with no EndFile, every action to the end is cleared.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim proc As ActionEntity = CType(args(1), ActionEntity)
            Dim actions As ActionCollection = CType(args(2), ActionCollection)
            Dim index As Integer = CInt(args(3))
            Dim key As String = CStr(args(4))
            ' [IF] upgradeのキーなし => 実行, あり => [IF]実行するキーがあったなら実行
            Dim upgrades As List(Of String) = CType(server.GetParameter("UpgradeKeys"), List(Of String))
            If upgrades Is Nothing OrElse Not upgrades.Contains(key) Then
                ' 次の MO_SCRIPT_END_FILE まで変数消して回避(Elseみたいな処理を実装)
                For count As Integer = index + 1 To actions.Count - 1
                    If actions(count).Block = Block.EndFile Then
                        Exit For
                    End If
                    actions(count).Identifier = String.Empty
                    actions(count).Service = Scripts.Service.none
                Next
            End If
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, PSC.Framework.Net.Scripts.ActionEntity, PSC.Framework.Net.Scripts.ActionCollection, 現アクションインデックス, プロパティ, 一致確認文字列)</param>
        <InvokeAttribute("skip_collection_checkdefault")>
        Private Sub SkipCollectionWithCheckDefaultSetting(ByVal args() As Object)
            ' Reads the property named args(4) from the "SystemDefault" model by reflection. The
            ' following actions stay untouched only when its ToString equals args(5) exactly,
            ' including case; otherwise they are cleared up to the next EndFile block as in
            ' SkipCollection.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim proc As ActionEntity = CType(args(1), ActionEntity)
            Dim actions As ActionCollection = CType(args(2), ActionCollection)
            Dim index As Integer = CInt(args(3))
            Dim ps As Object = Nothing
            Dim name As String = CStr(args(4))
            Dim dataModel As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            ps = ReflectionUtils.GetPropertyValue(name, dataModel)
            Dim pattern As String = CStr(args(5))
            If Not ps Is Nothing AndAlso pattern.Equals(ps.ToString()) Then
                Return
            End If
            ' 次の MO_SCRIPT_END_FILE まで変数消して回避
            For count As Integer = index + 1 To actions.Count - 1
                If actions(count).Block = Block.EndFile Then
                    Exit For
                End If
                actions(count).Identifier = String.Empty
                actions(count).Service = Scripts.Service.none
            Next
        End Sub

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, IFtpClient)</param>
        <InvokeAttribute("delete_server_old_log")>
        Private Sub DeleteServerOldLog(ByVal args() As Object)
            ' Uses the same condition as VerifyServerLogFile, but instead of failing it deletes
            ' every entry that matches args(4). Absolute names are reduced to their last segment,
            ' so "/log/a.log" is deleted as "a.log" within entry.Path.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim action As ActionEntity = CType(args(2), ActionEntity)
            Dim path As String = CStr(args(3))
            Dim file As String = CStr(args(4))
            Dim wrong As String = CStr(args(5))
            Dim current As Listing = ftp.List(file, path, True)
            Dim defect As Listing = ftp.List(wrong, path, True)
            If current.Count > 0 AndAlso defect.Count > 0 Then
                For Each entry As ListEntry In current
                    Dim files() As String = entry.Name.Split("/"c)
                    Dim filename As String = If(entry.Name.StartsWith("/"), files(files.Length - 1), entry.Name)
                    ftp.Delete(entry.Path, filename)
                Next
            End If
        End Sub
#Region "WEBバージョン情報取得"

        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, FTPパターン文字列, WEBファイル...)</param>
        <InvokeAttribute("get_web_information")>
        Private Sub GetWebInformation(ByVal args() As Object) 'MO_SCRIPT_WEB_VERSIONタグ
            ' Finds the first completed download whose file name equals any of the ";"-separated
            ' names in args(1), ignoring case. Its " * " header lines, taken from the first four
            ' lines with the marker removed, go to WebVersionManager.SetWebInformation; when no
            ' file matches, the method returns quietly.
            Dim server As ServerEntity = CType(args(0), ServerEntity)

            ' WEBファイル群の取得
            Dim files As List(Of FtpFile) = New List(Of FtpFile)()
            For i As Integer = 2 To args.Length - 1
                files.AddRange(CType(args(i), FtpFile()))
            Next

            ' WEBライセンスファイルの取得
            Dim license As List(Of String) = New List(Of String)(args(1).ToString().Split(";"c))

            ' WEBライセンスファイルからバージョン取得(1つのみ)
            Dim lfile = files.FindAll(Function(x)
                                          ' Keeps only completed downloads; Find then returns the
                                          ' first one whose bare file name is in the license list.
                                          Return x.Status = FtpFileStatus.Complete
                                      End Function).Find(Function(x)
                                                             Return license.Exists(Function(y)
                                                                                       Return IO.Path.GetFileName(x.RemoteFileName).Equals(y, StringComparison.OrdinalIgnoreCase)
                                                                                   End Function)
                                                         End Function)


            If lfile Is Nothing Then
                Return
            End If
            Dim lines As List(Of String) = New List(Of String)()
            Using reader As StreamReader = New StreamReader(lfile.LocalStream)
                While Not reader.EndOfStream AndAlso lines.Count <= 3
                    lines.Add(reader.ReadLine())
                End While
            End Using
            Using ms As MemoryStream = New MemoryStream()
                Dim writer As StreamWriter = New StreamWriter(ms)
                For Each line As String In lines
                    If line.StartsWith(" * ", StringComparison.InvariantCultureIgnoreCase) Then
                        writer.WriteLine(line.Replace(" * ", ""))
                        writer.Flush()
                    End If
                Next
                ms.Seek(0, SeekOrigin.Begin)
                Dim manager As WebVersionManager = New WebVersionManager()
                manager.SetWebInformation(server, ms)
            End Using
        End Sub

#End Region

        ''' <summary>
        ''' Backing field for WorkDirectory; it is Nothing until a caller sets the property.
        ''' </summary>
        Private _workDirectory As String

        ''' <param name="args">(Midarel.Entity.ServerEntity)</param>
        <InvokeAttribute("set_parameter_web_version")>
        Private Sub SetParameterWebVersion(ByVal args() As Object)
            ' Stores WebVersion under the web key that CompareUpgradeVersion reads as the current
            ' value for non-special system types.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' WEBバージョン設定
            server.SetParameter((New UpgradeManager()).GetWebKey(), server.WebVersion)
        End Sub

        ''' <param name="args">(Midarel.Entity.ServerEntity, Key)</param>
        <InvokeAttribute("set_parameter_version")>
        Private Sub SetParameterVersion(ByVal args() As Object)
            ' The key comes from args(2) and the value is the server's current Version.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim key As String = CStr(args(2))
            ' BACバージョン設定
            server.SetParameter(key, server.Version)
        End Sub

        ''' <param name="args">(Midarel.Entity.ServerEntity)</param>
        <InvokeAttribute("set_bac_version")>
        Private Sub SetBacVersion(ByVal args() As Object)
            ' The key comes from args(1). CStr of a missing parameter gives Nothing, which
            ' IsNullOrEmpty catches, and the check then throws InvalidOperationException.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim key As String = CStr(args(1))
            ' BACバージョン設定
            server.Version = CStr(server.GetParameter(key))
            If String.IsNullOrEmpty(server.Version) Then
                Throw New InvalidOperationException("BACnetバージョンが取得出来ませんでした。")
            End If
        End Sub

        <InvokeAttribute("get_chiller_version_from_ctl")>
        Private Sub GetChillerRemoteVersionFromCtl(ByVal args() As Object)
            ' Downloads args(3) to a temporary file and uses its whole text, trimmed, as
            ' server.Version and as the parameter args(4). There is no 550 handling here, so any
            ' protocol error propagates, and the temporary file is deleted either way.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim remotefile As String = args(3).ToString()
            Dim key As String = args(4).ToString()
            Dim tempfile As String = IO.Path.GetTempFileName()
            Try
                Dim ftpfile As FtpFile = ftp.[Get](remotefile, tempfile)
                server.Version = IO.File.ReadAllText(tempfile).Trim()
                server.SetParameter(key, server.Version)
            Finally
                IO.File.Delete(tempfile)
            End Try
        End Sub

        ''' <summary>キャンセル可能処理の更新</summary>
        ''' <param name="args">パラメータ(Midarel.Entity.ServerEntity, ボタン操作許可／禁止)</param>
        <InvokeAttribute("notify_cancelable")>
        Private Sub NotifyCancelableOperation(ByVal args() As Object)
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' Boolean.Parse accepts "True" or "False" in any case, with surrounding white space;
            ' any other text throws FormatException.
            Dim flag As Boolean = Boolean.Parse(args(2).ToString())
            If flag Then
                OnStatusChanged(ControlStatus.cancelable, server)
            Else
                OnStatusChanged(ControlStatus.uncancelable, server)
            End If
        End Sub

        ''' <summary>
        ''' Asks listeners through OnActionExecuting with Cancel starting as False. If Cancel comes
        ''' back True, it reports ProcessState.change and throws ActionCancelException, which ends
        ''' the current step. action may be Nothing, as the backup and size loops pass it.
        ''' </summary>
        Private Sub ConfirmCancel(ByVal server As ServerEntity, ByVal action As ActionEntity)
            Dim cancel As ActionCancelEventArgs = New ActionCancelEventArgs(server, action, False)
            OnActionExecuting(cancel)
            If cancel.Cancel Then
                OnProcessStateChange(ProcessState.change)
                Throw New ActionCancelException(action)
            End If
        End Sub

        ''' <summary>一致するキーのファイルマッピングコレクションの取得</summary>
        ''' <param name="identifier">識別キー</param>
        ''' <returns>ファイルマッピングコレクション</returns>
        Private Function GetMappingCollection(ByVal identifier As String) As FileMappingCollection
            ' Loads the mapping file anew on every call, so callers inside loops read it again
            ' each time.
            Dim manager As FileMappingManager = New FileMappingManager()
            manager.Load()
            Return manager.GetFileMapping(identifier)
        End Function

        ''' <summary>
        ''' Maps a script keyword to a zip file, rewriting fileName and directory in place, and
        ''' returns whether that file exists. "system" needs the Application group selected.
        ''' "restore" gives the latest backup; "shipping" and "system" look up VersionManager, with
        ''' "system" adding "_system" to the lookup key; "choice" and "update" pick fixed names in
        ''' RestoreDirectory; any other name gets ".zip" in the given directory.
        ''' </summary>
        Private Function TryGetZipFileName(ByVal server As ServerEntity,
                                           ByRef fileName As String,
                                           ByRef directory As String) As Boolean

            ' Without the Application group, "system" returns False before fileName or directory
            ' are changed.
            If String.Equals(fileName, "system", StringComparison.InvariantCultureIgnoreCase) Then
                ' autoでTCSが選択されていない場合はFALSEを返す
                If Not (server.TruncateGroup And Midarel.Entity.TruncateGroup.Application) = Midarel.Entity.TruncateGroup.Application Then
                    Return False
                End If
            End If

            If String.Equals(fileName, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = Path.GetFileName(_recentFileName)
                directory = Path.GetDirectoryName(_recentFileName)
            ElseIf String.Equals(fileName, "shipping", StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(fileName, "system", StringComparison.InvariantCultureIgnoreCase) Then
                Dim manager = New VersionManager()
                manager.Load()
                ' Shipping or System
                Dim calc As String = If(String.Equals(fileName, "system", StringComparison.InvariantCultureIgnoreCase), "_system", "")
                Dim version As VersionEntity = Nothing
                Select Case server.SystemType
                    Case SystemTypes.cmd_ocs_server
                        Select Case server.ServerType
                            Case ServerTypes.Undefined
                                version = manager.GetVersion(server.SystemType, server.Version)
                            Case ServerTypes.Standalone
                                ' For Standalone cmd ocs servers the lookup key joins the
                                ' non-empty version parts with "_": Version "1", UI "2", Web
                                ' empty, EM "3" and Language "ja" give "1_2_3_ja", plus "_system"
                                ' for the system keyword.
                                Dim filter() As String = New String() {server.Version, server.UIVersion, server.WebVersion, server.EMVersion, server.Language}
                                Dim target As String = String.Join("_", Array.FindAll(Of String)(filter, Function(x)
                                                                                                             Return Not String.IsNullOrEmpty(x)
                                                                                                         End Function))
                                version = manager.GetVersion(server.SystemType, String.Concat(target, calc))
                        End Select
                    Case SystemTypes.tfm_Linux_server, SystemTypes.tfm_Linux_client
                        Select Case server.ServerType
                            Case ServerTypes.Undefined
                                version = manager.GetVersion(server.SystemType, server.Version)
                            Case ServerTypes.bac_ess_web
                                ' For bac_ess_web the key is "Version_WebVersion"; other server
                                ' types of these two system types leave version as Nothing.
                                version = manager.GetVersion(server.SystemType, String.Format("{0}_{1}", server.Version, server.WebVersion))
                        End Select
                    Case Else
                        version = manager.GetVersion(server.SystemType, server.Version)
                End Select
                ' 該当データが見つかればZipファイル特定
                If Not version Is Nothing Then
                    Dim filePath = Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), version.Path)
                    fileName = Path.GetFileName(filePath)
                    directory = Path.GetDirectoryName(filePath)
                End If
            ElseIf String.Equals(fileName, "choice", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "backup.zip"
                directory = server.RestoreDirectory
            ElseIf String.Equals(fileName, "update", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "versionup.zip"
                directory = server.RestoreDirectory
            Else
                fileName = fileName & ".zip"
            End If
            ' True only when the resolved file exists on disk; the callers return or throw on
            ' False.
            Return IO.File.Exists(Path.Combine(directory, fileName))
        End Function

        <InvokeAttribute("script_sleep")>
        Private Sub ScriptSleep(ByVal args() As Object)
            ' args(2) is a number of whole seconds; text that does not parse gives 0, so no wait
            ' takes place.
            Dim sec As Integer = 0
            Int32.TryParse(args(2).ToString(), sec)
            Thread.Sleep(sec * 1000)
        End Sub

        <InvokeAttribute("echo_check")>
        Private Sub CheckEcho(ByVal args() As Object)
            ' Pings server.Address until the expected state is seen or the time budget runs out.
            ' action.Response "true" waits for a reply and "false" waits for silence; action.Retry
            ' is the budget in seconds and action.Request the pause between pings in milliseconds.
            ' With any other Response, valid never turns True, so the loop runs until the budget
            ' is used up.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim action As ActionEntity = CType(args(1), ActionEntity)

            Dim count As Integer = action.Retry
            Dim retry As Integer = count
            Dim span As Integer = 1000
            ' TryParse sets span to 0 when it fails, so the If puts back the 1000 ms default.
            span = If(Int32.TryParse(action.Request, span), span, 1000)

            ' PINGオブジェクトの生成
            Dim ping As Ping = New Ping()
            Dim valid As Boolean = False
            Dim echo As Boolean = False
            ' ストップウォッチで残時間チェック
            Dim sw As Stopwatch = New Stopwatch()
            sw.Reset()
            sw.Start()
            ' [REPEAT]
            Do
                Try
                    Dim reply As PingReply = ping.Send(server.Address)
                    If reply.Status = IPStatus.Success Then
                        ' [IF]存在チェックの場合、確認完了
                        If action.Response.Equals("true", StringComparison.OrdinalIgnoreCase) Then
                            valid = True
                        End If
                        echo = True
                        ' Exit Try skips the Throw below; a failed status or a Send exception both
                        ' end in the Catch, which treats them as no echo.
                        Exit Try
                    End If
                    ' PINGが失敗やタイムアウトの場合
                    Throw New Exception()
                Catch ex As Exception
                    ' [IF]不在チェックの場合、確認完了
                    If action.Response.Equals("false", StringComparison.OrdinalIgnoreCase) Then
                        valid = True
                    End If
                    echo = False
                End Try

                ' The remaining seconds use Convert.ToInt32, which rounds halves to even: Retry 10
                ' with 2500 ms elapsed gives 10 - 2 = 8.
                retry = count - Convert.ToInt32(sw.ElapsedMilliseconds / 1000)
                OnActionExecution(server, New ActionEntity() With { _
                    .Service = action.Service,
                    .Request = String.Format("Echo OK:{0} / PingCheck OK:{1} TimeRemain:{2}sec", echo, valid, retry)
                }, Nothing)
                ' Pauses only when another attempt will follow; because the loop runs while retry
                ' >= 0, one more attempt is made when exactly zero seconds remain.
                If Not valid AndAlso retry >= 0 Then
                    Thread.Sleep(span)
                End If

            Loop While Not valid AndAlso retry >= 0
            ping.Dispose()

            ' IgnoreException lets a failed check end quietly instead of raising ScriptException.
            If Not valid AndAlso Not action.IgnoreException Then
                Throw New ScriptException(action, New Exception("Ping応答に問題があります."))
            End If
        End Sub

        <InvokeAttribute("ip_change")>
        Private Sub ChangeIPAddress(ByVal args() As Object)
            ' Copies Name into Address only when Name is a valid IP address text; a Nothing name
            ' throws ArgumentNullException and any other text throws ArgumentException.
            Dim device As ServerEntity = CType(args(0), ServerEntity)
            If device.Name Is Nothing Then Throw New ArgumentNullException("ServerEntity.Name(NULL)")

            Dim name As String = device.Name.ToString()
            Dim addr As IPAddress = Nothing
            If Not IPAddress.TryParse(name, addr) Then Throw New ArgumentException("ServerEntity.Name(IP)")

            device.Address = device.Name.ToString()
        End Sub
    End Class
End Namespace
