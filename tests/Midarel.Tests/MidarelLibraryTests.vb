Imports System.IO
Imports System.Text
Imports Xunit
Imports PSC.Framework.Attribute
Imports PSC.Framework.Serialization
Imports Midarel.Attribute
Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.Manager

''' <summary>
''' The shared library's rules that the MidarelIT jobs rest on: the password backup archive with its
''' backup.txt, the dispatch of script steps, the truncate groups the main window combines, and the
''' script and file-mapping data files.
''' </summary>
Public Class MidarelLibraryTests

    ''' <summary>
    ''' Gives each test its own new folder under the temp path, named "midarel-" plus a 32-digit
    ''' GUID with no hyphens, so runs never share files; each caller deletes it recursively in its
    ''' Finally block.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "midarel-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' ManufactureManager.Compress writes backup.txt and the files into a password zip; Restore reads
    ' them back from the zip. A second Compress (skip.txt) reopens the archive and adds an entry.
    <Fact>
    Public Sub BackupArchiveKeepsFilesAndLogBehindItsPassword()
        Dim dir As String = NewFolder()
        Try
            Dim zipPath As String = Path.Combine(dir, "backup.zip")
            Dim logPath As String = Path.Combine(dir, "backup.txt")
            Dim log As New LogCollection()
            log.Add(New LogEntity With {.FileName = "/data/setting/a.csv", .Size = 3, .LastWriteDate = New DateTime(2024, 5, 10, 8, 30, 0), .IsSuccess = True, .IsRestore = True})
            log.Add(New LogEntity With {.FileName = "/data/log/b.log", .Size = 2, .LastWriteDate = New DateTime(2024, 5, 11), .IsSuccess = True})
            Using stream As New LogStream(logPath, "template.xml")
                stream.Write(log)
            End Using
            Using zip As New ZipStream(zipPath, "secret")
                zip.Write(New MemoryStream(Encoding.ASCII.GetBytes("abc")), "/data/setting/a.csv")
                zip.Write(New ArchiveFileEntry("backup.txt", New MemoryStream(System.IO.File.ReadAllBytes(logPath))))
            End Using
            ' Opening the existing archive again with the same password and writing must keep the
            ' earlier entries: backup.txt and a.csv are still found after this write.
            Using zip As New ZipStream(zipPath, "secret")
                zip.Write(New MemoryStream(Encoding.ASCII.GetBytes("skip")), "skip.txt")
            End Using

            ' Without the password, entry names are still visible to Exists, but reading the
            ' content of backup.txt throws.
            Using zip As New ZipStream(zipPath)
                Assert.True(zip.Exists("backup.txt"))
                Assert.True(zip.Exists("data/setting/a.csv"))
                Assert.False(zip.Exists("version.txt"))
                Assert.ThrowsAny(Of Exception)(Function() zip.Read("backup.txt"))
            End Using
            Using zip As New ZipStream(zipPath, "secret")
                ' With the password, a missing entry reads as 0 and leaves BaseStream Nothing. A
                ' present entry returns its byte count and leaves its bytes in BaseStream, which
                ' the LogStream below parses.
                Assert.Equal(0, zip.Read("version.txt"))
                Assert.Null(zip.BaseStream)
                Assert.True(zip.Read("backup.txt") > 0)
                Dim read As New LogCollection()
                Using stream As New LogStream(zip.BaseStream, "template.xml")
                    stream.Read(read)
                End Using
                Assert.Equal(2, read.Count)
                Assert.Equal("/data/setting/a.csv", read(0).FileName)
                Assert.Equal(3D, read(0).Size)
                Assert.Equal(New DateTime(2024, 5, 10, 8, 30, 0), read(0).LastWriteDate)
                Assert.True(read(0).IsRestore)
                Assert.False(read(1).IsRestore)
                ' The count is the entry's length in bytes: "abc" gives 3 and "skip" gives 4.
                Assert.Equal(3, zip.Read(read(0).FileName))
                Assert.Equal("abc", Encoding.ASCII.GetString(zip.BaseStream.ToArray()))
                Assert.Equal(4, zip.Read("skip.txt"))
            End Using
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' This is the smallest possible AbstractInvoker. Invoke matches the name in InvokeAttribute,
    ''' not the method name. args(0) is the server to fill and args(1) is the raw text the device
    ''' answered.
    ''' </summary>
    Private Class RomInvoker
        Inherits AbstractInvoker

        <InvokeAttribute("rom_version")>
        Private Sub AnalyzeRomVersion(ByVal args() As Object)
            CType(args(0), ServerEntity).SetRomInformation(CStr(args(1)))
        End Sub
    End Class

    ' CommandManager hands each step's Identifier to AbstractInvoker.Invoke, which must reach the
    ' private tagged method; rom_version parses the device's version answer into the server.
    <Fact>
    Public Sub InvokeRunsThePrivateStepTaggedWithTheName()
        Dim server As New ServerEntity("127.0.0.1")
        Dim invoker As New RomInvoker()
        ' The answer includes the echoed command and the prompt. From "ROM Ver 2.05.01 (24/05/10)"
        ' the step takes Version "2.05.01", and reads the bracketed date as year/month/day, giving
        ' 10 May 2024.
        invoker.Invoke("rom_version", New Object() {server, "version" & vbCrLf & "ROM Ver 2.05.01 (24/05/10)" & vbCrLf & "> "})
        Assert.Equal("2.05.01", server.Version)
        Assert.Equal(New DateTime(2024, 5, 10), server.Release)
        ' An unknown step name raises MissingMethodException. An answer with no version line fails
        ' with ApplicationException.
        Assert.Throws(Of MissingMethodException)(Sub() invoker.Invoke("no_such_step", New Object() {server}))
        Assert.Throws(Of ApplicationException)(Sub() invoker.Invoke("rom_version", New Object() {server, "command not found"}))
    End Sub

    ' MainWindow builds these groups; the script steps take every member whose bits are all set and
    ' read its Value as the mapping key, so each such member needs one (and no group comes twice).
    Private Shared Function SelectedKeys(ByVal selected As TruncateGroup) As List(Of String)
        Dim keys As New List(Of String)()
        For Each g As TruncateGroup In [Enum].GetValues(GetType(TruncateGroup))
            ' The test (selected And g) = g keeps every member whose bits all lie inside the
            ' selection, combined members included. So ITZOnly selected yields three keys:
            ' CompliantInitialize, ITZ and ITZOnly itself. None is skipped explicitly, because a
            ' zero value would pass the bit test for any selection.
            If (selected And g) <> g OrElse g = TruncateGroup.None Then Continue For
            keys.Add(ValueAttribute.GetValueAttribute(g).ToString())
        Next
        ' If two members produced the same key, for example two names sharing one numeric value,
        ' this check fails.
        Assert.Equal(keys.Count, keys.Distinct().Count())
        Return keys
    End Function

    <Fact>
    Public Sub TruncateGroupsOfTheMainWindowAllHaveMappingKeys()
        ' Adding flags equals Or only while their bits do not overlap. ToString returning
        ' "ITZOnly" and "All" shows that each sum is itself a named member.
        Dim initializeItz As TruncateGroup = TruncateGroup.CompliantInitialize + TruncateGroup.ITZ
        Dim initializeAll As TruncateGroup = TruncateGroup.CompliantInitialize + TruncateGroup.ITHardDisk
        Assert.Equal("ITZOnly", initializeItz.ToString())
        Assert.Equal("All", initializeAll.ToString())
        Assert.Equal({"truncate_compliant_initialize", "truncate_itz", "truncate_itz_only"}, SelectedKeys(initializeItz).ToArray())
        Assert.Equal(3, SelectedKeys(initializeAll).Count)

        Dim settingDelete As TruncateGroup = TruncateGroup.Initialize Or TruncateGroup.Schedule Or TruncateGroup.Alarm Or
            TruncateGroup.ReportSpooler Or TruncateGroup.Icon Or TruncateGroup.Layout Or TruncateGroup.AlignGrid Or
            TruncateGroup.CompliantTrend Or TruncateGroup.RestoreDefaultTrend
        ' Nine groups selected give nine keys, one per group.
        Assert.Equal(9, SelectedKeys(settingDelete).Count)
        Assert.Equal(2, SelectedKeys(TruncateGroup.Restore Or TruncateGroup.PointLog).Count)
    End Sub

    ' The script and the file mappings are plain XML data files read through XmlFileSerializer.
    <Fact>
    Public Sub ScriptAndFileMappingFilesGiveTheDeviceStepsAndMappings()
        Dim dir As String = NewFolder()
        Try
            Dim scriptPath As String = Path.Combine(dir, "Script.xml")
            ' The script has one ITZ device with a two-step FullBackup script and a single
            ' truncate entry, for Schedule.
            System.IO.File.WriteAllText(scriptPath,
                "<Command>" &
                "<Device SystemType=""ITZ"">" &
                "<Script Operation=""FullBackup""><Action Service=""FTP"" Request=""login user pass"" />" &
                "<Action Service=""Internal"" Request=""ftp backup"" Identifier=""backup_manufacture"" /></Script>" &
                "<Truncate Group=""Schedule"" Name=""/data/schedule;/data/calendar*"" />" &
                "</Device></Command>")
            Dim command As Command = New XmlFileSerializer(Of Command)().Deserialize(scriptPath)
            ' The Device element names no ServerType, yet asking for Unicenter finds it.
            Dim device As DeviceEntity = command.GetDevice(SystemTypes.ITZ, ServerTypes.Unicenter)
            Dim actions = device.ScriptCollection(CInt(OperationTypes.FullBackup)).ActionCollection
            Assert.Equal(2, actions.Count)
            Assert.Equal("backup_manufacture", actions(1).Identifier)
            Assert.Equal("/data/schedule;/data/calendar*", device.TruncateCollection.GetEntity(TruncateGroup.Schedule).Name)
            Assert.Null(device.TruncateCollection.GetEntity(TruncateGroup.Alarm))
            Assert.Throws(Of ApplicationException)(Function() device.ScriptCollection(CInt(OperationTypes.Restore)))

            Dim mappingPath As String = Path.Combine(dir, "Mapping.xml")
            ' The first mapping matches names with the regex "\.csv$". The second uses a backslash
            ' path, a fixed Name, and "Day" as its ReportType text.
            System.IO.File.WriteAllText(mappingPath,
                "<Mappings><Mapping Identifier=""backup"">" &
                "<FileMapping Path=""/data/setting"" SearchPattern=""\.csv$"" FileOperation=""Download Zip Restore"" />" &
                "<FileMapping Path=""\data\report"" Name=""daily.lst"" SearchPattern=""{0}.csv"" FileOperation=""Backup"" ReportType=""Day"" />" &
                "</Mapping></Mappings>")
            Dim manager As New FileMappingManager(mappingPath)
            manager.Load()
            Dim mappings As FileMappingCollection = manager.GetFileMapping("backup")
            ' The lookup still matches with backslashes and an upper-case "CSV". A file in a
            ' subfolder, or with another extension, finds nothing, so only direct children of the
            ' mapped folder match.
            Dim setting As FileMappingEntity = mappings.GetFileMapping("data\setting\a.CSV")
            Assert.NotNull(setting)
            ' The operation text "Download Zip Restore" is read as flags; the test expects both
            ' the Backup bit and the Restore bit to be set.
            Assert.Equal(FileOperation.Backup, setting.FileOperation And FileOperation.Backup)
            Assert.Equal(FileOperation.Restore, setting.FileOperation And FileOperation.Restore)
            Assert.Null(mappings.GetFileMapping("/data/setting/sub/a.csv"))
            Assert.Null(mappings.GetFileMapping("/data/setting/a.txt"))
            ' The backslash path in the file matches a forward-slash lookup, and the text "Day" is
            ' read as ReportType.Daily.
            Assert.Equal(ReportType.Daily, mappings.GetFileMapping("/data/report/daily.lst").ReportType)
            ' An identifier with no Mapping gives an empty collection, not Nothing.
            Assert.Empty(manager.GetFileMapping("truncate_alarm"))

            Dim bmsPath As String = Path.Combine(dir, "System.xml")
            ' Both entries are for ITZ. The one without ServerType answers a Unicenter lookup, the
            ' Siserver entry answers Siserver, and a system type with no entry gives Nothing.
            System.IO.File.WriteAllText(bmsPath,
                "<BmsCollection>" &
                "<Bms SystemType=""ITZ"" DefaultIpAddress=""192.168.1.10"" SystemCharset=""shift_jis"" Encoding=""shift_jis""><Option Key=""Default"" Value=""True"" /></Bms>" &
                "<Bms SystemType=""ITZ"" ServerType=""Siserver"" SystemCharset=""utf-8"" />" &
                "</BmsCollection>")
            Dim bms As New BmsManager(bmsPath)
            Assert.Equal("192.168.1.10", bms.GetBmsEntity(SystemTypes.ITZ, ServerTypes.Unicenter).DefaultIpAddress)
            Assert.Equal("utf-8", bms.GetBmsEntity(SystemTypes.ITZ, ServerTypes.Siserver).SystemCharset)
            Assert.Null(bms.GetBmsEntity(SystemTypes.Compliant, ServerTypes.Unicenter))
            ' Items keeps the file order, so index 0 is the first Bms element. Its "shift_jis"
            ' Encoding resolves to code page 932.
            Dim first As BmsEntity = bms.Read().Items(0)
            Assert.Equal("True", first.Options.GetKeyValueEntity("Default").Value)
            Assert.Equal(932, first.Encoding.CodePage)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
