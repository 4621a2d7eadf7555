Imports System.IO
Imports System.Text
Imports Xunit
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity

''' <summary>
''' The MidarelIT device jobs against the controller stand-in (stubs/Controller/start.sh, started by
''' the test run on 127.0.0.1): each job runs its script from MidarelIT's Data/Script.xml through
''' CommandManager and ProxyInvoker wired as MainWindow.Execute wires them, in an application domain
''' set up as the installed program (its folder and MidarelIT.exe.config), and the test then looks at
''' the device's disk by FTP. Every test first puts the sample disk back.
''' </summary>
<Collection("controller stand-in")>
Public Class MidarelITDeviceTests

    ''' <summary>
    ''' The script jobs and the FTP checks both go to this loopback address, so all tests of the
    ''' class share one device and its disk.
    ''' </summary>
    Private Const Address As String = "127.0.0.1"

    ''' <summary>
    ''' Computed once, when the class is first used; the paths to the program build, the sample disk
    ''' and the upgrade folder are all built from it.
    ''' </summary>
    Private Shared ReadOnly Root As String = FindRoot()

    Private Shared Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.File.Exists(Path.Combine(dir, "Midarel.sln"))
            ' BaseDirectory ends in a separator, and GetDirectoryName of such a path gives back
            ' the same folder, so the trim is what makes each pass climb one level.
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return dir
    End Function

#Region " The job runner, in the program's own domain "

    ''' <summary>Runs one job as MainWindow.Execute does, without the window.</summary>
    Public Class JobRunner
        Inherits MarshalByRefObject

        ''' <summary>"Complete", or "Failure|step identifier|message"; then "|ROM 1.00>1.10" lines of the Upgrades parameter.</summary>
        Public Function Run(ByVal systemType As SystemTypes, ByVal modelNo As Integer, ByVal operation As OperationTypes,
                            ByVal group As TruncateGroup, ByVal restoreDirectory As String, ByVal workDirectory As String,
                            ByVal parameter As String, ByVal sameVersionAnswer As Boolean) As String
            ' The model default supplies the system and server types the server entity carries,
            ' and is also handed to the script as its SystemDefault parameter.
            Dim modelDefault = New Midarel.IT.Manager.SystemModelDefaultManager().GetSystemModelDefault(systemType, modelNo, True)
            Dim server As New ServerEntity(Address) With {.Address = Address, .Operation = operation, .TruncateGroup = group,
                                                          .RestoreDirectory = restoreDirectory,
                                                          .SystemType = modelDefault.SystemType, .ServerType = modelDefault.ServerType}
            server.SetParameter("SystemDefault", modelDefault)
            ' When a parameter is given, it is stored under the server type's name; the ITZ
            ' hard-disk test passes "All" this way.
            If parameter IsNot Nothing Then server.SetParameter(server.ServerType.ToString(), parameter)

            Dim invoker As New Midarel.IT.Controller.ProxyInvoker() With {.WorkDirectory = workDirectory}
            ' Only the check_upgrade_version step is affected: with sameVersionAnswer False it is
            ' cancelled, and every other action runs unchanged.
            AddHandler invoker.ActionExecuting, Sub(sender, e) If e.Action IsNot Nothing AndAlso e.Action.Identifier = "check_upgrade_version" Then e.Cancel = Not sameVersionAnswer
            Dim manager As New Midarel.IT.Manager.CommandManager(invoker) With {.WorkDirectory = workDirectory}
            ' The manager is given message ids for only two keys, "Complete" and "Connect".
            manager.Messages = New Dictionary(Of String, String) From {{"Complete", "405"}, {"Connect", "401"}}
            ' "no end" stays the result if neither Complete nor Failure is ever reported, so a job
            ' that stops silently fails the tests' equality checks.
            Dim result As String = "no end"
            Dim lastError As String = String.Empty
            ' Keeps the request and error of the action that threw, so a Failure result carries
            ' the underlying error and not only the manager's message; each later exception
            ' overwrites it.
            AddHandler manager.ActionExecution, Sub(sender, e) If e.Exception IsNot Nothing Then lastError = String.Format(" ({0}: {1})", e.Action.Request, e.Exception.Message)
            AddHandler manager.ProcessStateChanged,
                Sub(sender, e)
                    If e.State = ProcessState.Complete Then
                        result = "Complete"
                    ElseIf e.State = ProcessState.Failure Then
                        ' Only a ScriptException carries the failing action, whose Identifier
                        ' becomes the middle field; any other exception leaves that field empty,
                        ' giving "Failure||message (request: error)".
                        Dim script = TryCast(e.Exception, PSC.Framework.Net.Scripts.ScriptException)
                        result = String.Format("Failure|{0}|{1}{2}", If(script Is Nothing, "", script.Action.Identifier), e.Message, lastError)
                    End If
                End Sub
            manager.Load()
            Try
                ' Exceptions from Execute are dropped here; the outcome is whatever the
                ' ProcessStateChanged handler recorded, and the Upgrades parameter is read either
                ' way.
                manager.Execute(CInt(operation), server)
            Catch ex As Exception
            End Try
            ' Upgrades maps a part name to a pair {old, new}; each entry appends "|name old>new",
            ' so ROM 1.00 to 1.10 gives "|ROM 1.00>1.10". The entries follow the dictionary's
            ' order, and the upgrade test expects ROM before WEB.
            Dim upgrades = TryCast(server.GetParameter("Upgrades"), Dictionary(Of String, String()))
            If upgrades IsNot Nothing Then
                For Each key As String In upgrades.Keys
                    result &= String.Format("|{0} {1}>{2}", key, upgrades(key)(0), upgrades(key)(1))
                Next
            End If
            Return result
        End Function

        ''' <summary>The message the Restore dialog's folder check gives, or "" when it accepts the folder.</summary>
        Public Function CheckRestoreFolder(ByVal folder As String) As String
            ' CheckFolder is not public, so it is called by reflection; Using disposes the dialog
            ' whether the folder is accepted or refused.
            Using dialog As New Midarel.IT.RestoreConfirmDialog()
                Try
                    GetType(Midarel.IT.RestoreConfirmDialog).GetMethod("CheckFolder", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dialog, New Object() {folder})
                Catch ex As Reflection.TargetInvocationException
                    ' Reflection wraps the check's exception in TargetInvocationException; joining
                    ' its message with message 602's text lets the caller compare the two.
                    Return ex.InnerException.Message & "|" & dialog.MessageManager.GetMessage(602)
                End Try
            End Using
            ' An empty string means CheckFolder returned without throwing.
            Return String.Empty
        End Function

    End Class

    ''' <summary>script: another file than Data/Script.xml as the app setting Script.</summary>
    Private Shared Function WithRunner(Of T)(ByVal use As Func(Of JobRunner, T), Optional ByVal script As String = Nothing) As T
        ' MidarelIT's build output becomes the domain's application base, so its assemblies,
        ' config and Data files resolve as they do for the installed program.
        Dim program As String = Path.Combine(Root, "MidarelIT", "src", "bin", "Debug", "net48")
        Dim config As String = Path.Combine(program, "MidarelIT.exe.config")
        If script IsNot Nothing Then
            ' The copy is the program's config with only the text Data\Script.xml replaced by the
            ' given path; it goes in a new temp folder, so the build's own config is left as it
            ' is.
            Dim copy As String = Path.Combine(NewFolder(), "MidarelIT.exe.config")
            IO.File.WriteAllText(copy, IO.File.ReadAllText(config).Replace("Data\Script.xml", script))
            config = copy
        End If
        Dim setup As New AppDomainSetup() With {.ApplicationBase = program & Path.DirectorySeparatorChar, .ConfigurationFile = config}
        ' A new domain per call gives each job fresh static state and its own config; the Finally
        ' unloads it even when use throws.
        Dim domain As AppDomain = AppDomain.CreateDomain("MidarelIT", Nothing, setup)
        Try
            ' JobRunner derives from MarshalByRefObject, so the test holds a proxy and Run
            ' executes inside the new domain; its arguments and result (strings, enums, Booleans)
            ' cross the boundary by value.
            Dim runner = CType(domain.CreateInstanceFromAndUnwrap(GetType(JobRunner).Assembly.Location, GetType(JobRunner).FullName), JobRunner)
            Return use(runner)
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Function RunJob(ByVal systemType As SystemTypes, ByVal modelNo As Integer, ByVal operation As OperationTypes, ByVal group As TruncateGroup,
                                   Optional ByVal restoreDirectory As String = Nothing, Optional ByVal workDirectory As String = Nothing,
                                   Optional ByVal parameter As String = Nothing, Optional ByVal sameVersionAnswer As Boolean = True,
                                   Optional ByVal script As String = Nothing) As String
        ' Without a work directory, each job gets an empty temp folder of its own.
        Return WithRunner(Function(runner) runner.Run(systemType, modelNo, operation, group, restoreDirectory, If(workDirectory, NewFolder()), parameter, sameVersionAnswer), script)
    End Function

#End Region

#Region " The device's disk, by FTP "

    Private Shared Function Connect() As FtpClient
        ' Each helper below opens a fresh connection and closes it in its Finally, so no
        ' connection is shared between calls.
        Return New FtpClient() With {.Server = Address, .Username = "controller", .Password = "controller"}
    End Function

    ''' <summary>Puts the sample disk (stubs/Controller/disk), or the files of the folder disk, on the device.</summary>
    Friend Shared Sub ResetDisk(Optional ByVal disk As String = Nothing)
        Dim ftp As FtpClient = Connect()
        Try
            ' Copies the folder's files, sub-folders included, to the device root; the backup test
            ' relies on a second call with another folder adding its files next to the sample
            ' disk's.
            ftp.Put(If(disk, Path.Combine(Root, "stubs", "Controller", "disk")), "*", "/", True, False)
        Finally
            ftp.Close()
        End Try
    End Sub

    ''' <summary>The names in a device folder (files and folders).</summary>
    Friend Shared Function Names(ByVal folder As String) As String()
        Dim ftp As FtpClient = Connect()
        Try
            ' "." and ".." are dropped and the names sorted, so tests can compare against a fixed
            ' array such as {"point.def", "system.def"}.
            Return ftp.List(String.Empty, folder, True).Select(Function(entry) entry.Name).Where(Function(name) name <> "." AndAlso name <> "..").OrderBy(Function(name) name).ToArray()
        Finally
            ftp.Close()
        End Try
    End Function

    Private Shared Function ReadDevice(ByVal file As String) As String
        Dim ftp As FtpClient = Connect()
        Try
            Using stream As New MemoryStream()
                ftp.Get(file, stream)
                ' The whole device file is read into memory and decoded as UTF-8, the same
                ' encoding WriteOnDevice sends.
                Return Encoding.UTF8.GetString(stream.ToArray())
            End Using
        Finally
            ftp.Close()
        End Try
    End Function

    Friend Shared Sub WriteOnDevice(ByVal file As String, ByVal text As String)
        Dim ftp As FtpClient = Connect()
        Try
            ftp.Put(New MemoryStream(Encoding.UTF8.GetBytes(text)), file)
        Finally
            ftp.Close()
        End Try
    End Sub

    ''' <summary>Deletes a file, or a folder's files and sub-folders (a name ending in "/").</summary>
    Friend Shared Sub DeleteOnDevice(ByVal file As String)
        Dim ftp As FtpClient = Connect()
        Try
            ' A trailing "/" clears the folder's files and sub-folders, while the folder itself
            ' stays listable and empty; any other path is deleted as a single file, relative to
            ' the root.
            If file.EndsWith("/") Then ftp.Delete(file, String.Empty, True, True) Else ftp.Delete("/", file)
        Finally
            ftp.Close()
        End Try
    End Sub

    Friend Shared Function NewFolder() As String
        ' Each call makes a new, empty folder under the temp path, and nothing here deletes these
        ' folders afterwards.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "midarel-it-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

#End Region

    ' Tool > Full Backup, then Tool > Restore from that folder: backup.zip holds backup.txt,
    ' version.txt and the device's files, those of the trend and history sub-folders too (also a
    ' month and a day that no data file names); a setting file and the trend and history files
    ' deleted in between come back.
    <Fact>
    Public Sub FullBackupThenRestoreBringsTheFilesBack()
        ' Every test begins by putting the disk back, because jobs delete or rewrite device files
        ' and all tests share the one device.
        ResetDisk()
        Dim added As String = NewFolder()
        For Each file As String In {"data/trend/202402/trend_02.csv", "data/history/20240315/history.log"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(added, file)))
            ' Each added file's content is its own path followed by ",1,2,3", which the reads
            ' after Restore compare against.
            IO.File.WriteAllText(Path.Combine(added, file), file & ",1,2,3")
        Next
        ResetDisk(added)
        Dim work As String = NewFolder()
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.FullBackup, TruncateGroup.None, workDirectory:=work))
        Using zip As New ZipStream(Path.Combine(work, "backup.zip"), "midarel")
            For Each entry As String In {"backup.txt", "version.txt", "data/setting/system.def", "data/schedule/schedule.dat", "wwwroot/location.txt", "wwwroot/layout/floor1.xml",
                                    "data/trend/202401/trend_01.csv", "data/history/20240102/history.log", "data/trend/202402/trend_02.csv", "data/history/20240315/history.log"}
                Assert.True(zip.Exists(entry), entry)
            Next
            ' Read selects version.txt, and reading BaseStream afterwards yields that entry's
            ' text.
            zip.Read("version.txt")
            Assert.Contains("Version=1.00", New StreamReader(zip.BaseStream).ReadToEnd())
        End Using
        ' backup.txt puts a tab after each device path, so matching with the tab hits a whole path
        ' and not a prefix of a longer one.
        Assert.Contains("/data/history/20240101/history.log" & vbTab, IO.File.ReadAllText(Path.Combine(work, "backup.txt")))
        ' The folder the backup has just filled passes the Restore dialog's folder check.
        Assert.Equal("", WithRunner(Function(runner) runner.CheckRestoreFolder(work)))
        Dim empty As String = NewFolder()
        Dim refused As String() = WithRunner(Function(runner) runner.CheckRestoreFolder(empty)).Split("|"c)
        ' For an empty folder, the check's exception message must equal message 602's text, which
        ' shows the refusal uses that message.
        Assert.Equal(refused(1), refused(0))

        ' The contents are read before deleting, so the restored files can be compared with them
        ' as text.
        Dim original As String = ReadDevice("/data/setting/system.def")
        Dim trend As String = ReadDevice("/data/trend/202401/trend_01.csv")
        DeleteOnDevice("/data/setting/system.def")
        DeleteOnDevice("/data/trend/")
        DeleteOnDevice("/data/history/")
        Assert.Empty(Names("/data/history"))
        ' Restore reads from the backup folder and runs with the Restore truncate group; its work
        ' folder is a fresh empty one.
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.Restore, TruncateGroup.Restore, restoreDirectory:=work))
        Assert.Equal(original, ReadDevice("/data/setting/system.def"))
        Assert.Equal(trend, ReadDevice("/data/trend/202401/trend_01.csv"))
        Assert.Equal("data/trend/202402/trend_02.csv,1,2,3", ReadDevice("/data/trend/202402/trend_02.csv"))
        Assert.Equal("data/history/20240315/history.log,1,2,3", ReadDevice("/data/history/20240315/history.log"))
    End Sub

    ' Operation > Execute, "Delete only Setting Files" (with the model's layout default).
    <Fact>
    Public Sub SettingInitializeDeletesTheSettingFiles()
        ResetDisk()
        ' The flags are combined with Or: Layout added to Initialize also empties wwwroot/layout,
        ' while the schedule files survive.
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.SettingInitialize, TruncateGroup.Initialize Or TruncateGroup.Layout))
        Assert.Empty(Names("/data/setting"))
        Assert.Empty(Names("/wwwroot/layout"))
        Assert.Equal({"calendar.dat", "schedule.dat"}, Names("/data/schedule"))
    End Sub

    ' Operation > Execute, "Delete specific data" with Schedule and Position ticked: only those go.
    <Fact>
    Public Sub SettingDeleteEmptiesOnlyTheTickedGroups()
        ResetDisk()
        ' Only the schedule folder empties; wwwroot, alarm and setting keep their files.
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.SettingDelete, TruncateGroup.Schedule Or TruncateGroup.AlignGrid))
        Assert.Empty(Names("/data/schedule"))
        Assert.Equal({"layout", "version.xml"}, Names("/wwwroot"))
        Assert.Equal({"alarm.log"}, Names("/data/alarm"))
        Assert.Equal({"point.def", "system.def"}, Names("/data/setting"))
    End Sub

    ' Tool > deletecontrollerbackup.
    <Fact>
    Public Sub DeleteControllerBackupRemovesTheBackupFiles()
        ResetDisk()
        ' TrendControllerBackup under SettingDelete empties /data/backup and leaves the setting
        ' files.
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.SettingDelete, TruncateGroup.TrendControllerBackup))
        Assert.Empty(Names("/data/backup"))
        Assert.Equal({"point.def", "system.def"}, Names("/data/setting"))
    End Sub

    ' Tool > Initialize System: wipe, default package, reboot (the console drops and comes back).
    <Fact>
    Public Sub InitializeSystemWipesUploadsTheDefaultsAndReboots()
        ResetDisk()
        ' The job reboots the device partway through, so Complete also shows that the script got
        ' through the console dropping and coming back.
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.SystemInitialize,
                                        TruncateGroup.CompliantInitialize Or TruncateGroup.SiServer Or TruncateGroup.Layout))
        Assert.Empty(Names("/data/history"))
        Assert.Empty(Names("/data/schedule"))
        Assert.Empty(Names("/data/searchlog"))
        Assert.Contains("units=0", ReadDevice("/data/setting/system.def"))
        Assert.Equal({"layout", "location.txt", "version.xml"}, Names("/wwwroot"))
    End Sub

    ' Tool > Initialize System on ITZ with the "indent delete" box: the hard disk's data go too.
    <Fact>
    Public Sub InitializeSystemOfItzWithIndentDeleteWipesTheHardDisk()
        ResetDisk()
        ' "All" is stored under the ITZ server type's name; with ITHardDisk, it empties trend,
        ' history and icon, while the setting files stay.
        Assert.Equal("Complete", RunJob(SystemTypes.ITZ, 1, OperationTypes.SystemInitialize,
                                        TruncateGroup.CompliantInitialize + TruncateGroup.ITHardDisk, parameter:="All"))
        Assert.Empty(Names("/data/history"))
        Assert.Empty(Names("/data/trend"))
        Assert.Empty(Names("/data/icon"))
        Assert.Equal({"point.def", "system.def"}, Names("/data/setting"))
    End Sub

    ' Tool > Upgrade with the stand-in's versionup.zip: ROM and WEB 1.00 -> 1.10.
    <Fact>
    Public Sub UpgradeUploadsThePayloadAndReportsTheVersions()
        ResetDisk()
        ' Upgrade takes its package from restoreDirectory, here the folder of the sample
        ' versionup.zip.
        Dim result As String = RunJob(SystemTypes.Unicenter, 1, OperationTypes.Upgrade, TruncateGroup.UpgradeInitialize,
                                      restoreDirectory:=Path.Combine(Root, "stubs", "Controller", "upgrade"))
        Assert.Equal("Complete|ROM 1.00>1.10|WEB 1.00>1.10", result)
        Assert.Contains("<VERSION> 1.10", ReadDevice("/etc/rom_version"))
        Assert.Contains(" * 1.10", ReadDevice("/wwwroot/version.xml"))
    End Sub

    ' An upgrade package older than the device: check_upgrade_version stops the job (message 703)
    ' and nothing is uploaded.
    <Fact>
    Public Sub UpgradeToAnOlderVersionIsNotNeeded()
        ResetDisk()
        Dim folder As String = NewFolder()
        ' The package is built here: upgrade.txt lists ROM and WEB at 0.90, below the device's
        ' 1.00, and it carries an etc/rom_version that would lower the device's version if it were
        ' uploaded.
        Using zip As New ZipStream(Path.Combine(folder, "versionup.zip"), "midarel")
            zip.Write(New MemoryStream(Encoding.ASCII.GetBytes("Version=1.00" & vbCrLf)), "version.txt")
            zip.Write(New MemoryStream(Encoding.ASCII.GetBytes("ROM:0.90" & vbCrLf & "WEB:0.90" & vbCrLf)), "upgrade.txt")
            ' backup.txt lists the one file the package carries, with tab-separated fields in the
            ' same layout as a backup's list.
            zip.Write(New MemoryStream(Encoding.ASCII.GetBytes("/etc/rom_version" & vbTab & "15" & vbTab & "2024/01/01 00:00:00" & vbTab & "1" & vbTab & "1" & vbCrLf)), "backup.txt")
            zip.Write(New MemoryStream(Encoding.ASCII.GetBytes("<VERSION> 0.90" & vbLf)), "etc/rom_version")
        End Using
        ' sameVersionAnswer stays True, so the handler does not cancel the check; the Failure
        ' comes from the script's own version check.
        Dim result As String = RunJob(SystemTypes.Unicenter, 1, OperationTypes.Upgrade, TruncateGroup.UpgradeInitialize, restoreDirectory:=folder)
        Assert.StartsWith("Failure|check_upgrade_version|", result)
        ' The device still reports 1.00, which shows the upload step never ran.
        Assert.Contains("<VERSION> 1.00", ReadDevice("/etc/rom_version"))
    End Sub

    ' Tool > download (ITZ): the device's data folder under the work folder.
    <Fact>
    Public Sub DownloadFetchesTheDeviceFilesIntoTheWorkFolder()
        ResetDisk()
        Dim work As String = NewFolder()
        ' Download mirrors device paths under the work folder, so /data/setting/system.def lands
        ' at work\data\setting\system.def.
        Assert.Equal("Complete", RunJob(SystemTypes.ITZ, 1, OperationTypes.Download, TruncateGroup.None, workDirectory:=work))
        Assert.Equal(ReadDevice("/data/setting/system.def"), IO.File.ReadAllText(Path.Combine(work, "data", "setting", "system.def")))
        Assert.True(IO.File.Exists(Path.Combine(work, "data", "history", "20240101", "history.log")))
    End Sub

    ' A Telnet step without a Response takes the first text the device sends back (the ROM version) and goes on.
    <Fact>
    Public Sub TelnetStepWithoutResponseTakesTheReply()
        ' The script goes in a folder of its own, and the config copy points Script at it, so only
        ' these three Telnet steps run.
        Dim script As String = Path.Combine(NewFolder(), "Script.xml")
        ' &quot; inside the attribute quotes the prompt the login waits for; the version step has
        ' no Response, yet the logoff after it must still run.
        IO.File.WriteAllText(script, "<Command><Device SystemType=""Unicenter""><Script Operation=""Download"">" &
                             "<Action Service=""Telnet"" Request=""login controller &quot;controller# &quot;"" />" &
                             "<Action Service=""Telnet"" Request=""version"" Identifier=""rom_version"" />" &
                             "<Action Service=""Telnet"" Request=""logoff"" /></Script></Device></Command>")
        ' No ResetDisk: this script reads and writes no device files.
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.Download, TruncateGroup.None, script:=script))
    End Sub

    ' Tool > searchObjectLog Download: the search-object logs under the work folder.
    <Fact>
    Public Sub SearchObjectLogDownloadFetchesTheLogs()
        ResetDisk()
        Dim work As String = NewFolder()
        Assert.Equal("Complete", RunJob(SystemTypes.Unicenter, 1, OperationTypes.SearchObjectLogDownload, TruncateGroup.None, workDirectory:=work))
        ' Only file names are compared, so the single log must be the whole content of
        ' data/searchlog.
        Assert.Equal({"searchobject_20240101.log"}, Directory.GetFiles(Path.Combine(work, "data", "searchlog")).Select(Function(f) Path.GetFileName(f)).ToArray())
    End Sub

End Class
