Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Xunit

''' <summary>
''' MidarelSFC's BACnet, Chiller remote, Multi remote and Wifi control system types (and the cascade
''' master model with the CM server, whose editor offers the USB output): File > New through the system
''' select dialog, values and units entered with the editor's own items and dialogs, DEF output, USB
''' output and the BACnet upload, in the program's own domain.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcBacnetChillerWifiTests

    ''' <summary>Works the program's classes inside the program's domain.</summary>
    Public Class Driver
        Inherits MidarelSFCTests.Driver

        Private ReadOnly _timer As New Timer With {.Interval = 50}
        Private _main As Midarel.SFC.MainWindow

        Private Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
            Dim member As MemberInfo = If(CType(owner.GetType().GetProperty(name, flags), MemberInfo), owner.GetType().GetField(name, flags))
            Return CType(If(TypeOf member Is PropertyInfo, CType(member, PropertyInfo).GetValue(owner), CType(member, FieldInfo).GetValue(owner)), T)
        End Function

        Private Shared Function Editor() As Midarel.SFC.SystemConfigurationWindow
            Application.DoEvents()
            Return Application.OpenForms.OfType(Of Midarel.SFC.SystemConfigurationWindow)().Single()
        End Function

        ''' <summary>File > New with the system chosen in the system select dialog; returns the editor's tab names.</summary>
        Public Function CreateNew(ByVal system As Midarel.SystemTypes) As String
            Dim parameter As Parameter = New ParameterManager().Read()
            parameter.SystemModelNameEntity = New CorrespondenceModelManager().Read()
            _main = New Midarel.SFC.MainWindow With {.Parameter = parameter, .SheetSetting = New SheetSettingManager().GetSheetSetting()}
            AddHandler _timer.Tick, Sub()
                                        For Each dialog In Application.OpenForms.OfType(Of Midarel.SFC.SystemSelectDialog)().ToList()
                                            Field(Of ComboBox)(dialog, "SystemTypeComboBox").SelectedValue = CInt(system)
                                            Field(Of Button)(dialog, "OKActionButton").PerformClick()
                                        Next
                                    End Sub
            _timer.Start()
            _main.Show()
            Field(Of Button)(_main, "CreateButton").PerformClick()
            _timer.Stop()
            Dim tabs As TabControl = Field(Of TabControl)(Editor(), "tabSetting")
            Return String.Join(",", tabs.TabPages.Cast(Of TabPage)().Select(Function(page) page.Name))
        End Function

        ''' <summary>Types text into a cell of one of the editor's sheets as a user does.</summary>
        Public Sub Type(ByVal sheetName As String, ByVal column As Integer, ByVal row As Integer, ByVal text As String)
            Dim sheet As Sheet = Field(Of Sheet)(Editor(), sheetName)
            sheet.ActivePosition = New Position(column, row)
            sheet.EditState = True
            sheet.ActiveCell.Text = text
            sheet.EditState = False
            Application.DoEvents()
        End Sub

        ''' <summary>Clicks the button as a user does, its tab pages brought to the front first.</summary>
        Public Sub Click(ByVal buttonName As String)
            Dim button As Button = Field(Of Button)(Editor(), buttonName)
            Dim parent As Control = button.Parent
            While parent IsNot Nothing
                If TypeOf parent Is TabPage Then CType(parent.Parent, TabControl).SelectedTab = CType(parent, TabPage)
                parent = parent.Parent
            End While
            button.PerformClick()
            Application.DoEvents()
        End Sub

        ''' <summary>The editor after the checks and renumbering that its outputs run first (CheckAndRenumber).</summary>
        Private Shared Function CheckedEditor() As Midarel.SFC.SystemConfigurationWindow
            Dim window = Editor()
            Try
                window.GetType().GetMethod("CheckAndRenumber", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, Nothing)
            Catch ex As TargetInvocationException
                ' The sheet exceptions can't cross to the test's domain: their type and message do.
                Throw New InvalidOperationException(ex.InnerException.GetType().Name & ": " & ex.InnerException.Message)
            End Try
            Return window
        End Function

        ''' <summary>DEF output into folder as the editor's Output does after its folder dialog; returns the names written.</summary>
        Public Function OutputDef(ByVal folder As String) As String
            Dim window = CheckedEditor()
            Call New FileManagerFactory().GetFileManager(window.SystemDefault, window.Settings, window.Parameter.EquipmentEntity).OutputFiles(folder)
            Return String.Join(",", Directory.GetFiles(folder).Select(Function(file) Path.GetFileName(file)).OrderBy(Function(name) name))
        End Function

        ''' <summary>USB output as the editor's OutputToUsb does after its drive dialog, folder standing for the drive's root.</summary>
        Public Sub OutputUsb(ByVal folder As String)
            Dim window = CheckedEditor()
            Call New BnifUsbDataManager(window.Settings, window.Parameter.EquipmentEntity).OutputUploadFiles(folder, Midarel.SFC.UsbOutputTypes.Usually)
        End Sub

    End Class

    ''' <summary>
    ''' Fills a new file as a user does: the system rows the type shows, the server row's address, indoor units on the
    ''' root zone with Operation > 室内機 (three new, the first copied, the second deleted) and two outdoor units, their
    ''' models from the model dialogs. Message boxes are answered with OK and counted.
    ''' </summary>
    Public Class UnitDriver
        Inherits Driver

        Private WithEvents _answer As New Timer With {.Interval = 50}
        Private _boxes As Integer

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles _answer.Tick
            For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                If box.GetType().Name = "MessageBoxForm" Then
                    _boxes += 1
                    box.DialogResult = DialogResult.OK
                ElseIf TypeOf box Is IndoorModelSelectDialog Then
                    Part(Of FlowLayoutPanel)(box, "pnlIndoorUnit").Controls.OfType(Of RadioButton)().First(Function(radio) radio.Enabled).Checked = True
                    Part(Of Button)(box, "btnOK").PerformClick()
                ElseIf TypeOf box Is OutdoorModelSelectDialog Then
                    Part(Of Button)(box, "btnOK").PerformClick()
                End If
            Next
        End Sub

        ''' <summary>Clicks the window's menu item (e Nothing) or calls its handler of a sheet event or toolbar button.</summary>
        Private Shared Sub Handle(ByVal handler As String, ByVal e As EventArgs)
            Dim window = MidarelSFCTests.Driver.Editor()
            If e Is Nothing Then Part(Of ToolStripMenuItem)(window, handler).PerformClick() Else window.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, {Nothing, e})
            Application.DoEvents()
        End Sub

        ''' <summary>The project name, local ID and code language rows where shown; the server row's address (and TCS net count where shown).</summary>
        Public Sub Fill()
            _answer.Start()
            Dim system As Sheet = Part(Of Sheet)(MidarelSFCTests.Driver.Editor(), "shtSystem")
            For Each row In New Dictionary(Of SystemSettingRows, String) From {{SystemSettingRows.ProjectName, "Tower"}, {SystemSettingRows.LocalID, "4711"}, {SystemSettingRows.CodeFileAndTreeLanguage, "English"}}
                If Not system.Rows(row.Key).Hidden Then Type("shtSystem", 0, row.Key, row.Value)
            Next
            Type("shtServerSetting", ServerSettingColumns.IPAddress, 1, "192.168.10.20")
            Type("shtServerSetting", ServerSettingColumns.SubnetMask, 1, "255.255.255.0")
            Type("shtServerSetting", ServerSettingColumns.DefaultGateway, 1, "192.168.10.1")
            If Not Part(Of Sheet)(MidarelSFCTests.Driver.Editor(), "shtServerSetting").Columns(ServerSettingColumns.TcsNetCount).Hidden Then Type("shtServerSetting", ServerSettingColumns.TcsNetCount, 1, "1")
        End Sub

        ''' <summary>Types the address into the server row; returns the address server 1 holds and the message boxes shown so far.</summary>
        Public Function TypeServerAddress(ByVal address As String) As String
            Type("shtServerSetting", ServerSettingColumns.IPAddress, 1, address)
            Return MidarelSFCTests.Driver.Editor().Settings.ServerSettings(1).IPAddress.Replace(" ", "") & "|" & _boxes
        End Function

        ''' <summary>The indoor and outdoor units (addresses, names Room0-2 and Out0-1, models) and the indoor count where shown.</summary>
        Public Sub AddUnits()
            Dim window = MidarelSFCTests.Driver.Editor()
            For i As Integer = 1 To 3
                Handle("OperationIndoorNewToolStripMenuItem", Nothing)
            Next
            Dim indoor As Sheet = Part(Of Sheet)(window, "shtIndoor")
            indoor.ActivePosition = New Position(IndoorSettingColumns.UnitName, 0)
            Handle("OperationIndoorCopyToolStripMenuItem", Nothing)
            indoor.ActivePosition = New Position(IndoorSettingColumns.UnitName, 1)
            Handle("OperationIndoorDeleteToolStripMenuItem", Nothing)
            For row As Integer = 0 To indoor.MaxRows - 1
                Type("shtIndoor", IndoorSettingColumns.ModelNo, row, "1")
                Type("shtIndoor", IndoorSettingColumns.LineAddress, row, CStr(row + 1))
                Type("shtIndoor", IndoorSettingColumns.UnitName, row, "Room" & row)
                indoor.ActivePosition = New Position(IndoorSettingColumns.ModelName, row)
                Handle("shtIndoor_CellClick", New ClickEventArgs(IndoorSettingColumns.ModelName, row))
            Next
            Dim outdoor As Sheet = Part(Of Sheet)(window, "shtOutdoor")
            Clipboard.SetText("Outdoor 10HP")
            For row As Integer = 0 To 1
                Handle("tsbOutdoorNew_Click", EventArgs.Empty)
                Type("shtOutdoor", OutdoorSettingColumns.LineAddress, row, CStr(row + 1))
                Type("shtOutdoor", OutdoorSettingColumns.UnitName, row, "Out" & row)
                outdoor.ActivePosition = New Position(OutdoorSettingColumns.ModelName, row)
                Handle("shtOutdoor_CellClick", New ClickEventArgs(OutdoorSettingColumns.ModelName, row))
                outdoor.ActivePosition = New Position(OutdoorSettingColumns.CombinationModel, row)
                Handle("shtOutdoor_KeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
            Next
            If Not Part(Of Sheet)(window, "shtSystem").Rows(SystemSettingRows.MaximumIndoor).Hidden Then Type("shtSystem", 0, SystemSettingRows.MaximumIndoor, "3")
        End Sub

    End Class

    Friend Shared ReadOnly EntryStub As New Lazy(Of String)(
        Function()
            Dim builder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("midarel-entry"), Emit.AssemblyBuilderAccess.Save, Path.GetTempPath())
            builder.SetCustomAttribute(New Emit.CustomAttributeBuilder(GetType(AssemblyProductAttribute).GetConstructor({GetType(String)}), {"MidarelSFC"}))
            Dim type = builder.DefineDynamicModule("midarel-entry.exe").DefineType("Entry")
            Dim main = type.DefineMethod("Main", MethodAttributes.Static Or MethodAttributes.Public)
            main.GetILGenerator().Emit(Emit.OpCodes.Ret)
            type.CreateType()
            builder.SetEntryPoint(main)
            builder.Save("midarel-entry.exe")
            Return Path.Combine(Path.GetTempPath(), "midarel-entry.exe")
        End Function)

    Private Shared Sub WithProgram(ByVal use As Action(Of Driver))
        Dim program As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(program, "Midarel.sln"))
            program = Path.GetDirectoryName(program.TrimEnd(Path.DirectorySeparatorChar))
        End While
        program = Path.Combine(program, "003_MidarelSFC", "src", "bin", "Debug", "net48")
        Dim domain As AppDomain = AppDomain.CreateDomain("MidarelSFC", Nothing, New AppDomainSetup() With {
            .ApplicationBase = program & Path.DirectorySeparatorChar, .ConfigurationFile = Path.Combine(program, "MidarelSFC.exe.config")})
        Try
            ' A started program has an entry assembly (the USB output names its work folder after it, the BACnet files
            ' show its product): an empty one here.
            domain.ExecuteAssembly(EntryStub.Value)
            use(CType(domain.CreateInstanceFromAndUnwrap(GetType(Driver).Assembly.Location, GetType(Driver).FullName), Driver))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    ''' <summary>A new file of the model through File > New, then use in the program's domain.</summary>
    Private Shared Sub WithNewFile(ByVal system As Midarel.SystemTypes, ByVal model As Integer, ByVal use As Action(Of UnitDriver))
        MidarelSFCTests.WithProgram(
            Sub(program As UnitDriver)
                Try
                    program.Choice = system
                    program.ChoiceModel = model
                    program.Start()
                    CType(program, MidarelSFCTests.Driver).CreateNew()
                    use(program)
                Finally
                    program.Quit()
                End Try
            End Sub)
    End Sub

    ''' <summary>The text of the files DEF output writes into folder, in name order.</summary>
    Private Shared Function DefText(ByVal program As UnitDriver, ByVal folder As String) As String
        Return String.Join(vbLf, program.OutputDef(folder).Split(","c).Select(Function(name) File.ReadAllText(Path.Combine(folder, name))))
    End Function

    ' A new file of each type (BACnet interface, bac local, Chiller remote, Multi remote, Wifi control): the shown system
    ' rows left empty are the checker's message; then those rows, the server address and the units entered with the
    ' editor's items and dialogs; the saved file keeps the units and opens with its local ID -> DEF output after the
    ' checks holds the units and values (Chiller remote's files are its system and network files only).
    <Theory>
    <InlineData(Midarel.SystemTypes.BACnet, 1, "(?s)\tRoom0\t.*\tRoom1\t.*\tRoom2\t", "")>
    <InlineData(Midarel.SystemTypes.BACnet, 4, "(?s)\tRoom0\t.*\tRoom1\t.*\tRoom2\t.*address 192\.168\.10\.20", "")>
    <InlineData(Midarel.SystemTypes.ChillerRemote, 1, "(?s)LocalID=4711.*Address=192\.168\.10\.20/24", "4711")>
    <InlineData(Midarel.SystemTypes.MultiRemote, 1, "(?s)Address=192\.168\.10\.20/24.*,1,1\r?\n.*,1,2\r?\n.*,1,3\r?\n", "4711")>
    <InlineData(Midarel.SystemTypes.WifiControl, 1, "(?s),Room0\r?\n\d+,Room1\r?\n\d+,Room2\r?\n.*Tower", "")>
    Public Sub DefOutputHoldsTheUnitsAddedInTheEditor(ByVal system As Midarel.SystemTypes, ByVal model As Integer, ByVal written As String, ByVal localId As String)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(folder, "units.set")
        WithNewFile(system, model,
                    Sub(program)
                        Assert.StartsWith("InadequateInputException", Assert.Throws(Of InvalidOperationException)(Function() program.OutputDef(folder)).Message)
                        program.Fill()
                        program.AddUnits()
                        program.SaveAndClose(file)
                        Assert.Equal(localId, program.Reopen(file, SystemSettingRows.LocalID))
                        Assert.Matches(written, DefText(program, folder))
                    End Sub)
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(file), "<UnitName>Room\d</UnitName>").Count)
        Directory.Delete(folder, True)
    End Sub

    ' BACnet interface: its server row takes an address; server 0's is refused, the typed one retyped without a message.
    ' DEF output refuses the file's one indoor unit that is not there yet (221); with the units and a foreign device
    ' added, interfaces holds the typed address and bacnet_setting.xml the foreign device as its BBMD.
    <Fact>
    Public Sub BACnetInterfacesHoldsTheTypedServerAddress()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        WithNewFile(Midarel.SystemTypes.BACnet, 1,
                    Sub(program)
                        program.Fill()
                        Assert.Equal("192.168.10.20|1", program.TypeServerAddress("127.0.0.1"))
                        Assert.Equal("192.168.10.20|1", program.TypeServerAddress("192.168.10.20"))
                        Assert.Equal("ApplicationException: There are fewer indoor units than the number set.", Assert.Throws(Of InvalidOperationException)(Function() program.OutputDef(folder)).Message)
                        program.AddUnits()
                        program.Click("ControlForeignDeviceAddButton")
                        program.Type("ControlForeignDeviceSheet", 0, 0, "192.168.1.5")
                        program.Type("ControlForeignDeviceSheet", 1, 0, "255.255.255.0")
                        program.Type("ControlForeignDeviceSheet", 2, 0, "47808")
                        program.OutputDef(folder)
                    End Sub)
        Assert.StartsWith("address 192.168.10.20" & vbLf, File.ReadAllText(Path.Combine(folder, "interfaces")))
        Assert.Contains("<bbmd>192.168.1.5/24:47808</bbmd>", File.ReadAllText(Path.Combine(folder, "bacnet_setting.xml")))
        Directory.Delete(folder, True)
    End Sub

    ' BACnet upload: the DEF files go to /data/setting on the controller stand-in (Data/Script.xml, mapping
    ' "upload_bacnet"); a file the mapping does not name stays behind.
    <Fact>
    Public Sub BACnetUploadSendsTheDefFilesToTheController()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        IO.File.WriteAllText(Path.Combine(folder, "interfaces"), "address 127.0.0.1")
        IO.File.WriteAllText(Path.Combine(folder, "bacnet_setting.xml"), "<bacnet />")
        IO.File.WriteAllText(Path.Combine(folder, "notes.bak"), "kept")
        WithProgram(Sub(program) Assert.Equal("18,19", program.Upload(folder, Midarel.SystemTypes.BACnet)))
        Dim names As String() = MidarelITDeviceTests.Names("/data/setting")
        MidarelITDeviceTests.DeleteOnDevice("/data/setting/interfaces")
        MidarelITDeviceTests.DeleteOnDevice("/data/setting/bacnet_setting.xml")
        Assert.Contains("interfaces", names)
        Assert.Contains("bacnet_setting.xml", names)
        Assert.DoesNotContain("notes.bak", names)
        Directory.Delete(folder, True)
    End Sub

    ' USB output of the cascade master with the CM server, into a folder standing for the drive's root:
    ' the package holds the exchange table BACnetFileManager writes and the log.
    <Fact>
    Public Sub CascadeMasterUsbOutputWritesThePackage()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        WithProgram(
            Sub(program)
                Try
                    program.CreateNew(Midarel.SystemTypes.RemoteControllerCascadeMaster)
                    program.OutputUsb(folder)
                Finally
                    program.Quit()
                End Try
            End Sub)
        Using zip As New Midarel.Entity.ZipStream(Path.Combine(folder, "bnif", "upload.zip"))
            Assert.True(zip.Exists("setting/exchange_table.txt"))
            Assert.True(zip.Exists("upload.txt"))
        End Using
        Directory.Delete(folder, True)
    End Sub

End Class
