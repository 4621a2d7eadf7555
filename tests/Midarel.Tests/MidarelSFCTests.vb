Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Xunit

''' <summary>
''' MidarelSFC's start and its settings editor, run in an application domain set up as the
''' installed program (its folder, MidarelSFC.exe.config and the data files shipped with it).
''' </summary>
<Collection("controller stand-in")>
Public Class MidarelSFCTests

    Private Shared ReadOnly Program As String = FindProgram()

    Private Shared Function FindProgram() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(dir, "Midarel.sln"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return Path.Combine(dir, "MidarelSFC", "src", "bin", "Debug", "net48")
    End Function

    ''' <summary>Works the program's classes inside the program's domain.</summary>
    Public Class Driver
        Inherits MarshalByRefObject

        Private ReadOnly _timer As New Timer With {.Interval = 50}
        Protected _main As Midarel.SFC.MainWindow

        ''' <summary>The system type and model number the system select dialog is answered with.</summary>
        Public Property Choice As Midarel.SystemTypes = Midarel.SystemTypes.MultiRemote
        Public Property ChoiceModel As Integer = 1

        ''' <summary>What Startup reads: "frequency|systems of the models|type of the default sheet setting".</summary>
        Public Function ReadStart() As String
            Dim parameter As Parameter = New ParameterManager().Read()
            parameter.SystemModelNameEntity = New CorrespondenceModelManager().Read()
            Dim sheetSetting As SheetSetting = New SheetSettingManager().GetSheetSetting()
            Dim systems = parameter.SystemModelNameEntity.CorrespondenceModels.Cast(Of CorrespondenceModel)().Select(Function(m) m.SystemType.ToString())
            Return String.Join("|", {parameter.ProjectEntity.Frequency.ToString(), String.Join(",", systems), CInt(sheetSetting.SystemType).ToString()})
        End Function

        ''' <summary>Starts the main window as Startup does; the system select dialog is answered with OK.</summary>
        Public Sub Start()
            Dim parameter As Parameter = New ParameterManager().Read()
            parameter.SystemModelNameEntity = New CorrespondenceModelManager().Read()
            _main = New Midarel.SFC.MainWindow With {.Parameter = parameter, .SheetSetting = New SheetSettingManager().GetSheetSetting()}
            AddHandler _timer.Tick, Sub()
                                        For Each dialog In Application.OpenForms.OfType(Of Midarel.SFC.SystemSelectDialog)().ToList()
                                            Part(Of ComboBox)(dialog, "SystemTypeComboBox").SelectedValue = CInt(Choice)
                                            Dim models = Part(Of ComboBox)(dialog, "ModelNameComboBox")
                                            models.SelectedItem = CType(models.DataSource, List(Of CorrespondenceModel)).Find(Function(m) m.No = ChoiceModel)
                                            Part(Of Button)(dialog, "OKActionButton").PerformClick()
                                        Next
                                    End Sub
            _timer.Start()
            _main.Show()
            Application.DoEvents()
        End Sub

        Protected Shared Function Part(Of T)(ByVal owner As Object, ByVal name As String) As T
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
            Dim member As PropertyInfo = owner.GetType().GetProperty(name, flags)
            If member IsNot Nothing Then Return CType(member.GetValue(owner), T)
            Return CType(owner.GetType().GetField(name, flags).GetValue(owner), T)
        End Function

        Protected Shared Function Editor() As Midarel.SFC.SystemConfigurationWindow
            Application.DoEvents()
            Return Application.OpenForms.OfType(Of Midarel.SFC.SystemConfigurationWindow)().Single()
        End Function

        ''' <summary>File > New: the editor opens for the system chosen in the dialog; returns its tab names.</summary>
        Public Function CreateNew() As String
            Part(Of Button)(_main, "CreateButton").PerformClick()
            Dim tabs As TabControl = Part(Of TabControl)(Editor(), "tabSetting")
            Return String.Join(",", tabs.TabPages.Cast(Of TabPage)().Select(Function(page) page.Name))
        End Function

        ''' <summary>Types text into cell (0, row) of the system sheet as a user does; returns the setting of that row.</summary>
        Public Function TypeIntoSystemSheet(ByVal row As Integer, ByVal text As String) As String
            Dim sheet As Sheet = Part(Of Sheet)(Editor(), "shtSystem")
            sheet.ActivePosition = New Position(0, row)
            sheet.EditState = True
            sheet.ActiveCell.Text = text
            sheet.EditState = False
            Application.DoEvents()
            Return CStr(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(CType(row, Midarel.SFC.SystemSettingRows).ToString(), Editor().Settings.SystemSetting))
        End Function

        ''' <summary>The headers of the rows the server sheet shows.</summary>
        Public Function ShownServerRows() As String
            Dim sheet As Sheet = Part(Of Sheet)(Editor(), "shtServerSetting")
            Return String.Join(",", Enumerable.Range(0, sheet.MaxRows).Where(Function(row) Not sheet.Rows(row).Hidden).Select(Function(row) sheet.RowHeaders(0, row).Caption))
        End Function

        ''' <summary>Saves the editor's settings to the file as its save command does and closes it; returns the newest history entry's file.</summary>
        Public Function SaveAndClose(ByVal file As String) As String
            Dim window = Editor()
            window.GetType().GetMethod("SaveFile", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(String)}, Nothing).Invoke(window, {file})
            window.Close()
            Application.DoEvents()
            Return _main.Parameter.ProjectEntity.HistoryCollection(0).FilePath
        End Function

        ''' <summary>Opens the file as File > Open does; returns the text of cell (0, row) of the system sheet.</summary>
        Public Function Reopen(ByVal file As String, ByVal row As Integer) As String
            Dim settings As Midarel.Entity.Settings = New SettingManager().Read(file)
            _main.GetType().GetMethod("Execute", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Midarel.Entity.Settings), GetType(String)}, Nothing).Invoke(_main, {settings, file})
            Return Part(Of Sheet)(Editor(), "shtSystem")(0, row).Text
        End Function

        ''' <summary>
        ''' Uploads the files of folder to the controller stand-in on 127.0.0.1 as the upload window's Execute
        ''' does (OperationController, script 0, for BACnet its BACnet upload); returns its start and end codes (18, then 19 or 20).
        ''' </summary>
        Public Function Upload(ByVal folder As String, Optional ByVal system As Midarel.SystemTypes = Midarel.SystemTypes.MultiRemote) As String
            Dim model As CorrespondenceModel = New CorrespondenceModelManager().Read().GetCorrespondenceModelCollection(system)(0)
            ' State(0): the added files of the BACnet upload (none).
            Dim server As New Midarel.Entity.ServerEntity(model.ModelName) With {.Address = "127.0.0.1", .SystemType = model.SystemType, .ServerType = model.TargetServerType,
                                                                                 .State = New Object() {New List(Of FileInfo)}}
            server.SetParameter("SystemDefault", New SystemModelDefaultManager().GetSystemModelDefault(model.SystemType, model.No, True))
            Dim codes As New List(Of Integer)
            Dim finished As New Threading.ManualResetEvent(False)
            Dim controller As New Midarel.SFC.Controller.OperationController()
            controller.Messages("Complete") = "1505"
            AddHandler controller.StatusChanged, Sub(sender, e)
                                                     If e.EventType < 18 OrElse e.EventType > 20 Then Return
                                                     codes.Add(e.EventType)
                                                     If e.EventType <> 18 Then finished.Set()
                                                 End Sub
            If system = Midarel.SystemTypes.BACnet Then controller.BeginUploadBACnet(folder, server) Else controller.BeginUpload(folder, server)
            finished.WaitOne(60000)
            Return String.Join(",", codes)
        End Function

        Public Sub Quit()
            _timer.Stop()
            For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                form.Dispose()
            Next
        End Sub

    End Class

    Friend Shared Sub WithProgram(Of T As Driver)(ByVal use As Action(Of T))
        Dim setup As New AppDomainSetup() With {.ApplicationBase = Program & Path.DirectorySeparatorChar,
                                                .ConfigurationFile = Path.Combine(Program, "MidarelSFC.exe.config")}
        Dim domain As AppDomain = AppDomain.CreateDomain("MidarelSFC", Nothing, setup)
        Try
            use(CType(domain.CreateInstanceFromAndUnwrap(GetType(T).Assembly.Location, GetType(T).FullName), T))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    ' Start: the project, the correspondence models and the default sheet setting (Type -1) of the shipped data files.
    <Fact>
    Public Sub StartReadsTheShippedDataFiles()
        WithProgram(Sub(program As Driver) Assert.Matches("^50\|(\w+,)*MultiRemote(,\w+)*\|-1$", program.ReadStart()))
    End Sub

    Private Const LocalIdRow As Integer = Midarel.SFC.SystemSettingRows.LocalID

    ' New -> a value typed into the system sheet reaches the settings -> save -> open shows it again.
    <Fact>
    Public Sub NewEditSaveReopenKeepsTheTypedValue()
        Dim file As String = Path.Combine(Path.GetTempPath(), "MidarelSFCTests.mrs")
        WithProgram(
            Sub(program As Driver)
                Try
                    program.Start()
                    Assert.Contains("SystemTabPage", program.CreateNew())
                    Assert.Equal("4711", program.TypeIntoSystemSheet(LocalIdRow, "4711"))
                    ' The rows after the contacts reach the settings too, and the server sheet shows the system's rows only.
                    Assert.Equal("Tower", program.TypeIntoSystemSheet(Midarel.SFC.SystemSettingRows.ProjectName, "Tower"))
                    Assert.Equal("Gateway 1", program.ShownServerRows())
                    Assert.Equal(file, program.SaveAndClose(file))
                    Assert.Contains("<LocalID>4711</LocalID>", System.IO.File.ReadAllText(file))
                    Assert.Equal("4711", program.Reopen(file, LocalIdRow))
                Finally
                    program.Quit()
                End Try
            End Sub)
        System.IO.File.Delete(file)
    End Sub

    ' The upload steps' remote folder: the folders of the path that the controller lacks are made.
    <Fact>
    Public Sub MakeDirectoryRecursivelyMakesTheMissingFolders()
        Dim ftp As New Midarel.SFC.Connects.FrameworkFtpClient() With {.Server = "127.0.0.1", .Username = "controller", .Password = "controller"}
        Try
            Midarel.SFC.Connects.FtpClientHelper.MakeDirectoryRecursively(ftp, "/data/setting/hist/7")
            Assert.Equal({"7"}, MidarelITDeviceTests.Names("/data/setting/hist"))
            ftp.Invoke(PSC.Framework.Net.Ftp.FtpCommand.RemoveDirectory, "/data/setting/hist/7")
            ftp.Invoke(PSC.Framework.Net.Ftp.FtpCommand.RemoveDirectory, "/data/setting/hist")
        Finally
            ftp.Close()
        End Try
    End Sub

    ' Upload: the folder's .network file goes to /data/setting on the controller stand-in (Data/Script.xml
    ' script 0, mapping "upload"); a file the mapping does not name stays behind.
    <Fact>
    Public Sub UploadSendsTheMappedFilesOfTheFolderToTheController()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "midarel-sfc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "controller.network"), "[Network]")
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "kept")
        WithProgram(Sub(program As Driver) Assert.Equal("18,19", program.Upload(folder)))
        Dim names As String() = MidarelITDeviceTests.Names("/data/setting")
        MidarelITDeviceTests.DeleteOnDevice("/data/setting/controller.network")
        Assert.Contains("controller.network", names)
        Assert.DoesNotContain("notes.txt", names)
        Directory.Delete(folder, True)
    End Sub

End Class
