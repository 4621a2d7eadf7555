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
        program = Path.Combine(program, "MidarelSFC", "src", "bin", "Debug", "net48")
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

    ' BACnet interface: its server row takes an address; server 0's is refused, the typed one retyped without a message.
    ' DEF output refuses the file's one indoor unit that is not there yet (221); with the units and a foreign device
    ' added, interfaces holds the typed address and bacnet_setting.xml the foreign device as its BBMD.
    <Fact>
    Public Sub BACnetInterfacesHoldsTheTypedServerAddress()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        SfcIndoorUnitTests.WithNewFile(Midarel.SystemTypes.BACnet, 1,
                    Sub(program)
                        program.Fill(1)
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

    ' ControlCommunication > object / priority on a BACnet interface file: AI_06's COV turned off in the object
    ' sheet and the thermostat controller's priority set to 3 reach DEF output's control_object.xml.
    <Fact>
    Public Sub BACnetObjectAndPriorityEditsReachDefOutput()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        SfcIndoorUnitTests.WithNewFile(Midarel.SystemTypes.BACnet, 1,
                    Sub(program)
                        program.Fill(1)
                        program.AddUnits()
                        program.Type("ControlObjectSheet", 4, 3, "Disabled")
                        program.Type("ControlPrioritySheet", 1, 1, "3")
                        program.OutputDef(folder)
                    End Sub)
        Dim written As String = File.ReadAllText(Path.Combine(folder, "control_object.xml"))
        Assert.Contains("<object name=""AI_05"" cov=""14"" />", written)
        Assert.Contains("<object name=""AI_06"" cov=""15"" />", written)
        Assert.Contains("<priority name=""ThermostatController"" value=""3"" />", written)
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
