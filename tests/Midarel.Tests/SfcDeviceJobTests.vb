Imports System.IO
Imports System.Reflection
Imports Midarel.SFC.Entity
Imports Xunit

''' <summary>
''' MidarelSFC's jobs with a controller: File > download, Tool > pulse check, Tool > address search and
''' Tool > usb download, worked through the program's menu items and windows in an application domain set
''' up as the installed program, against the controller stand-in on 127.0.0.1.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcDeviceJobTests

    Public Class Driver
        Inherits MidarelSFCTests.Driver

        Private WithEvents _user As New Timer With {.Interval = 50}
        ''' <summary>What the user does with the window open now (it returns True when done with it).</summary>
        Private _step As Func(Of Form, Boolean)
        Private ReadOnly _seen As New List(Of String)
        Private _busy As Boolean

        ''' <summary>A started program has an entry assembly (the work folders are named after it): stub, an empty one.</summary>
        Public Sub Enter(ByVal stub As String)
            AppDomain.CurrentDomain.ExecuteAssembly(stub)
        End Sub

        ''' <summary>
        ''' Works the topmost window with _step; a Yes/No/Cancel question is answered Yes, other message boxes OK
        ''' (their texts kept: a window left open after one is cancelled, the test fails instead of waiting).
        ''' </summary>
        Private Sub Work(ByVal sender As Object, ByVal e As EventArgs) Handles _user.Tick
            Dim forms As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
            For Each box As Form In forms.Where(Function(f) f.GetType().Name = "MessageBoxForm")
                Dim field = Function(name As String) box.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)
                If CType(field("msgbox_buttons"), MessageBoxButtons) = MessageBoxButtons.YesNoCancel Then
                    box.DialogResult = DialogResult.Yes
                Else
                    _seen.Add(CStr(field("msgbox_text")))
                    box.DialogResult = DialogResult.OK
                End If
                Return
            Next
            If _busy OrElse forms.Count = 0 OrElse _step Is Nothing OrElse Not forms.Last().Enabled Then Return
            ' The step runs from the message loop, not in this tick, so the ticks go on while it waits in a dialog.
            Dim window As Form = forms.Last()
            _busy = True
            window.BeginInvoke(New MethodInvoker(Sub()
                                                     Try
                                                         If _step IsNot Nothing AndAlso _step(window) Then _step = Nothing
                                                     Finally
                                                         _busy = False
                                                     End Try
                                                 End Sub))
        End Sub

        ''' <summary>As a user edits the address (the window's buttons follow its validation).</summary>
        Private Shared Sub TouchAddress(ByVal window As Form)
            window.GetType().GetMethod("IpAddressNetworkBox_Validated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, {window, EventArgs.Empty})
        End Sub

        ''' <summary>Clicks the main window's menu item with the steps of the user in the windows it opens.</summary>
        Private Function Use(ByVal item As String, ByVal steps As Func(Of Form, Boolean)) As String
            _step = steps
            _user.Start()
            Part(Of ToolStripMenuItem)(_main, item).PerformClick()
            _user.Stop()
            Return String.Join("|", _seen)
        End Function

        ''' <summary>
        ''' File > download into folder from the stand-in; returns "floor 1 name/unit 1 name/newest history file"
        ''' of the settings the editor then shows, or the messages shown.
        ''' </summary>
        Public Function Download(ByVal folder As String) As String
            Dim messages As String = Use("FileDownloadToolStripMenuItem",
                Function(window)
                    If TypeOf window IsNot Midarel.SFC.SettingDownloadWindow Then Return False
                    If _seen.Count > 0 Then
                        window.DialogResult = DialogResult.Cancel
                        Return True
                    End If
                    Part(Of TextBox)(window, "DownloadFolderTextBox").Text = folder
                    TouchAddress(window)
                    Part(Of Button)(window, "DownloadButton").PerformClick()
                    Return False
                End Function)
            Dim editor = Application.OpenForms.OfType(Of Midarel.SFC.SystemConfigurationWindow)().SingleOrDefault()
            If editor Is Nothing Then Return messages
            Return String.Join("/", editor.Settings.ZoneNameSetting.FloorNames(0).Name, editor.Settings.ZoneSetting.GetIndoorList()(0).UnitName,
                               _main.Parameter.ProjectEntity.HistoryCollection(0).FilePath)
        End Function

        ''' <summary>
        ''' Tool > pulse check: a run that continues an earlier one (message 1907 answered Yes) into resultFile,
        ''' one collection from the stand-in, a second after its DAILY.whm is changed to nextCounts, then stop; returns the
        ''' rows of the pulse list, "interface-channel:start/present/count,...".
        ''' </summary>
        Public Function CheckPulses(ByVal resultFile As String, ByVal nextCounts As String) As String
            Dim rows As String = Nothing
            Dim started As Boolean = False
            Dim collections As Integer = 0
            Use("ToolPulseCheckStripMenuItem",
                Function(window)
                    If TypeOf window IsNot Midarel.SFC.PulseCheckWindow Then Return False
                    Dim sheet = Part(Of Midarel.SFC.UI.Forms.Control.SettingSheet)(window, "PulseDataSheet")
                    If Not started Then
                        ' What an earlier run left: its result file, its list and its start.
                        For Each value In {New KeyValuePair(Of String, Object)("_outputPath", resultFile), New KeyValuePair(Of String, Object)("_pulseCheckList", New List(Of PulseCheckEntity)),
                                           New KeyValuePair(Of String, Object)("_startTime", DateTime.Now)}
                            window.GetType().GetField(value.Key, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(window, value.Value)
                        Next
                        TouchAddress(window)
                        started = True
                        Part(Of ToolStripMenuItem)(window, "OperationStartToolStripMenuItem").PerformClick()
                    ElseIf Part(Of Timer)(window, "GetDataTimer").Enabled AndAlso collections = 0 Then
                        ' A collection has ended (the timer waits for the next one): the counts change and the timer ticks.
                        collections = 1
                        MidarelITDeviceTests.WriteOnDevice("/data/pulse/DAILY.whm", nextCounts)
                        window.GetType().GetMethod("GetDataTimer_Tick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, {window, EventArgs.Empty})
                    ElseIf Part(Of Timer)(window, "GetDataTimer").Enabled Then
                        rows = String.Join(",", Enumerable.Range(0, sheet.MaxRows).Select(Function(row) String.Format("{0}-{1}:{2}/{3}/{4}", sheet(0, row).Value, sheet(1, row).Value,
                                                                                                                     sheet(3, row).Value, sheet(4, row).Value, sheet(5, row).Value)))
                        Part(Of ToolStripMenuItem)(window, "OperationStopToolStripMenuItem").PerformClick()
                        window.Close()
                        Return True
                    End If
                    Return False
                End Function)
            Return rows & String.Join("|", _seen)
        End Function

        ''' <summary>Tool > address search > bacnet > bnif, then > wifi con if: returns the address each dialog shows, "single|multi".</summary>
        Public Function SearchAddresses() As String
            Dim found As New List(Of String)
            For Each item As String In {"ToolAddressSearchBnifStripMenuItem", "ToolAddressSearchWifiControlStripMenuItem"}
                Dim searched As Boolean = False
                Use(item,
                    Function(window)
                        If Not searched Then
                            searched = True
                            Part(Of Button)(window, "DeviceSearchButton").PerformClick()
                            Return False
                        End If
                        If TypeOf window Is Midarel.SFC.AddressSearchMultiDialog Then
                            Part(Of Button)(window, "CloseButton").PerformClick()
                            found.Add(CType(window, Midarel.SFC.AddressSearchMultiDialog).SelectedIpAddress)
                        Else
                            found.Add(Part(Of Control)(window, "IpAddressNetworkBox").Text)
                            Part(Of Button)(window, "CloseButton").PerformClick()
                        End If
                        Return True
                    End Function)
            Next
            Return String.Join("|", found)
        End Function

        ''' <summary>The upload's progress dialog told that the script stopped at the step identifier; returns the messages shown.</summary>
        Public Function FailUpload(ByVal identifier As String) As String
            _user.Start()
            Dim dialog As New Midarel.SFC.UploadProgressDialog()
            dialog.Show()
            dialog.ProcessStateChanged(dialog, New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(PSC.Framework.UI.Forms.Control.ProcessState.Failure,
                New PSC.Framework.Net.Scripts.ScriptException(New PSC.Framework.Net.Scripts.ActionEntity With {.Identifier = identifier})))
            _user.Stop()
            Return String.Join("|", _seen)
        End Function

        ''' <summary>Tool > usb download after its drive dialog, folder standing for the drive's root: the settings the helper builds.</summary>
        Public Sub OutputUsbDownload(ByVal folder As String)
            Dim settings As New Midarel.Entity.Settings With {.SystemType = Midarel.SystemTypes.BACnet, .ServerType = Midarel.ServerTypes.BacNetInterWorksServer,
                .SystemModelNo = Midarel.SFC.Utility.SettingUtility.GetSystemModelNo(Midarel.SystemTypes.BACnet, Midarel.ServerTypes.BacNetInterWorksServer, True)}
            Call New Midarel.SFC.Manager.BnifUsbDataManager(settings, _main.Parameter.EquipmentEntity).OutputDownloadFiles(folder)
        End Sub

    End Class

    ''' <summary>Starts the program (with an entry assembly) and hands its driver to use.</summary>
    Private Shared Sub WithProgram(ByVal use As Action(Of Driver))
        MidarelSFCTests.WithProgram(Of Driver)(
            Sub(program)
                Try
                    program.Enter(SfcBacnetChillerWifiTests.EntryStub.Value)
                    program.Start()
                    use(program)
                Finally
                    program.Quit()
                End Try
            End Sub)
    End Sub

    ' File > download: the newest dated settings file of /data/bacnet arrives in the folder, the definition
    ' files in its DEF folder; their floor and unit names are read into the settings, which the editor opens
    ' and the history lists.
    <Fact>
    Public Sub DownloadBringsTheSettingsAndTheirDefinitionFilesAndOpensThem()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(folder, "20240401120000.bns")
        WithProgram(Sub(program) Assert.Equal("Lobby/Lobby north/" & file, program.Download(folder)))
        Assert.Contains("<Name>Lobby</Name>", IO.File.ReadAllText(file))
        Dim def As String = Directory.GetDirectories(folder, "DEF_*").Single()
        Assert.Equal({"20240401120000.bns", "acname.def", "floor.def"}, Directory.GetFiles(def).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Directory.Delete(folder, True)
    End Sub

    ' Tool > pulse check: the first collection reads the channels of WHM_CH.DEF and the counts of DAILY.whm into
    ' the list as their start; the second, after the counts changed, keeps the start and counts the pulses since.
    ' The history file gets a line of the counts a collection, stop writes the result file; the definition folder
    ' lies beside them. Without WHM_CH.DEF on the controller a collection fails with message 1904.
    <Fact>
    Public Sub PulseCheckCollectsTwiceAndWritesTheResultAndHistory()
        MidarelITDeviceTests.DeleteOnDevice("/data/pulse/def/WHM_CH.DEF")
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim result As String = Path.Combine(folder, "result.csv")
        WithProgram(Sub(program) Assert.StartsWith("The download failed.", program.CheckPulses(Path.Combine(folder, "missing.csv"), "1,1300" & vbLf)))
        MidarelITDeviceTests.ResetDisk()
        WithProgram(Sub(program) Assert.Equal("1-1:1250/1300/50,1-2:340/400/60", program.CheckPulses(result, "1,1300" & vbLf & "2,400" & vbLf)))
        Assert.Equal("1,2,0.5,340,400,60,170,200,30", IO.File.ReadAllLines(result)(2))
        ' A continued run appends to the history file without a header.
        Dim history As String() = IO.File.ReadAllLines(Directory.GetFiles(folder, "2*.csv").Single())
        Assert.Equal(2, history.Length)
        Assert.EndsWith(vbTab & "1250" & vbTab & "340", history(0))
        Assert.EndsWith(vbTab & "1300" & vbTab & "400", history(1))
        Assert.True(IO.File.Exists(Path.Combine(Directory.GetDirectories(folder, "DEF_*").Single(), "WHM_CH.DEF")))
        Directory.Delete(folder, True)
    End Sub

    ' Tool > address search: the single search (bnif) and the multi search (wifi con if, the model name it looks
    ' for) find the stand-in's address.
    <Fact>
    Public Sub AddressSearchFindsTheController()
        WithProgram(Sub(program) Assert.Equal("127.0.0.1|127.0.0.1", program.SearchAddresses()))
    End Sub

    ' File > アップロード: a script stopped by the controller's version check says that the versions differ.
    <Fact>
    Public Sub UploadStoppedByTheVersionCheckSaysSo()
        WithProgram(Sub(program) Assert.Equal("The version of the controller does not match the setting data.", program.FailUpload("confirm_rom_version")))
    End Sub

    ' Tool > usb download: the package in the folder standing for the drive's root holds the text file that
    ' names the BNIF files to download (the zip opened with the program's own password constant).
    <Fact>
    Public Sub UsbDownloadWritesThePackageOfTheBnif()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        WithProgram(Sub(program) program.OutputUsbDownload(folder))
        Dim password = GetType(Midarel.SFC.Manager.BnifUsbDataManager).GetField("ZipFilePass", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Using zip As New Midarel.Entity.ZipStream(Path.Combine(folder, "bnif", "download.zip"), CStr(password))
            Assert.True(zip.Read("download.txt") > 0)
            Dim lines As String() = New StreamReader(zip.BaseStream).ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal({"interfaces", "bacnet_setting.xml"}, lines.Skip(1))
        End Using
        Directory.Delete(folder, True)
    End Sub

End Class
