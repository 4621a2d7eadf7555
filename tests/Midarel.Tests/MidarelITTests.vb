Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The local jobs of MidarelIT's main window (no device): the window runs in an application
''' domain set up as the installed program (its folder, its MidarelIT.exe.config and data files),
''' is driven through its own controls, and the message boxes it shows are read and answered.
''' </summary>
Public Class MidarelITTests

    Private Shared ReadOnly Root As String = FindRoot()

    Private Shared Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(dir, "Midarel.sln"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return dir
    End Function

    Private Shared ReadOnly Program As String = Path.Combine(Root, "MidarelIT", "src", "bin", "Debug", "net48")

#Region " The window, in the program's own domain "

    ''' <summary>Shows MainWindow and works it; the texts of the message boxes it shows are kept in Messages.</summary>
    Public Class WindowDriver
        Inherits MarshalByRefObject

        Private _window As Midarel.IT.MainWindow
        Private ReadOnly _timer As New Timer With {.Interval = 50}
        Private ReadOnly _handled As New HashSet(Of Form)
        Private _answer As DialogResult = DialogResult.OK
        Private _password As String

        Public ReadOnly Messages As New List(Of String)

        Public Sub New()
            AddHandler _timer.Tick, AddressOf AnswerOpenDialogs
        End Sub

        Public Sub Show()
            _window = New Midarel.IT.MainWindow()
            _window.Show()
            Application.DoEvents()
        End Sub

        Private Function Part(Of T)(ByVal owner As Object, ByVal name As String) As T
            Return CType(owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
        End Function

        Private Function Part(Of T)(ByVal name As String) As T
            Return Part(Of T)(_window, name)
        End Function

        ''' <summary>Chooses a system (and a model of it, by index) in the combos.</summary>
        Public Sub Choose(ByVal system As SystemTypes, Optional ByVal modelIndex As Integer = -1)
            Part(Of ComboBox)("TargetSystemComboBox").SelectedValue = CInt(system)
            If modelIndex >= 0 Then Part(Of ComboBox)("TargetSystemModelComboBox").SelectedIndex = modelIndex
        End Sub

        ''' <summary>The state as the user sees it: "system|model|address|names of the enabled items".</summary>
        Public Function State() As String
            Dim items As New List(Of String)
            For Each name As String In {"TargetSystemModelComboBox", "IpAddressNetworkBox", "PingButton", "InitializeGroupBox", "TrendGroupBox",
                                        "ReportCheckBox", "IconCheckBox", "LayoutCheckBox", "PositionCheckBox"}
                If Part(Of Control)(name).Enabled Then items.Add(name.Replace("CheckBox", "").Replace("GroupBox", "").Replace("ComboBox", ""))
            Next
            For Each name As String In {"ExecuteToolStripButton", "ToolFullBackupToolStripMenuItem", "ToolRestoreToolStripMenuItem", "ToolUpgradeToolStripMenuItem",
                                        "ToolDownloadToolStripMenuItem", "ToolDeleteControllerBackupToolStripMenuItem", "ToolSearchObjectLogDownloadToolStripMenuItem"}
                If Part(Of ToolStripItem)(name).Enabled Then items.Add(name.Replace("ToolStripMenuItem", "").Replace("ToolStripButton", "").Replace("Tool", ""))
            Next
            Return String.Join("|", {Part(Of ComboBox)("TargetSystemComboBox").Text, Part(Of ComboBox)("TargetSystemModelComboBox").Text,
                                     Part(Of Control)("IpAddressNetworkBox").Text, String.Join(",", items)})
        End Function

        ''' <summary>The systems of the system combo.</summary>
        Public Function Systems() As String
            Dim combo = Part(Of ComboBox)("TargetSystemComboBox")
            Return String.Join(",", Enumerable.Range(0, combo.Items.Count).Select(Function(index) combo.GetItemText(combo.Items(index))))
        End Function

        ''' <summary>Empties the last field of the address, as the operator does.</summary>
        Public Sub ClearLastAddressField()
            Part(Of Control)("IpAddressNetworkBox").Controls.OfType(Of TextBox)().Last().Text = String.Empty
        End Sub

        ''' <summary>The report of the ping job (what its message box shows) for address.</summary>
        Public Function PingReport(ByVal address As String) As String
            Dim work As New System.ComponentModel.DoWorkEventArgs(address)
            GetType(Midarel.IT.MainWindow).GetMethod("PingBackgroundWorker_DoWork", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(_window, {Nothing, work})
            Return work.Result.ToString()
        End Function

        ''' <summary>Help > About, a click in the hot area and the password typed into the password dialog.</summary>
        Public Sub About(ByVal password As String)
            _password = password
            Click("HelpAboutToolStripMenuItem")
        End Sub

        Public Function IsSecretMode() As Boolean
            Return _window.IsSecretMode
        End Function

        ''' <summary>Whether the language menu and a debug window are there.</summary>
        Public Function SecretModeShown() As Boolean
            Return Part(Of ToolStripItem)("ToolLanguageToolStripMenuItem").Available AndAlso Application.OpenForms.OfType(Of DebugWindow)().Any()
        End Function

        Public Sub ChooseLanguage(ByVal tag As String)
            Answering(DialogResult.OK, Sub() Part(Of ToolStripMenuItem)("ToolLanguageToolStripMenuItem").DropDownItems.Cast(Of ToolStripItem)().First(Function(item) tag.Equals(item.Tag)).PerformClick())
        End Sub

        ''' <summary>Clicks the button or menu item name; message boxes get answer.</summary>
        Public Sub Click(ByVal name As String, Optional ByVal answer As DialogResult = DialogResult.OK)
            Answering(answer, Sub() Part(Of ToolStripItem)(name).PerformClick())
        End Sub

        Private Sub Answering(ByVal answer As DialogResult, ByVal action As Action)
            _answer = answer
            _timer.Start()
            Try
                action()
                Application.DoEvents()
            Finally
                _timer.Stop()
            End Try
        End Sub

        Public Sub TickFolderName(Optional ByVal folder As String = "")
            Part(Of CheckBox)("BackupFolderCheckBox").Checked = True
            Part(Of TextBox)("BackupFolderTextBox").Text = folder
        End Sub

        Public Sub DeleteSpecificData()
            Part(Of RadioButton)("DeleteRadioButton").Checked = True
        End Sub

        Public Function IsOpen() As Boolean
            Return Not _window.IsDisposed AndAlso _window.Visible
        End Function

        ''' <summary>Answers the dialogs that are open: message boxes, the About box (a click in its hot area), the password dialog, the warning (ticked, OK).</summary>
        Private Sub AnswerOpenDialogs(ByVal sender As Object, ByVal e As EventArgs)
            For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If Not dialog.Visible OrElse Not _handled.Add(dialog) Then Continue For
                If dialog.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog)))
                    dialog.DialogResult = _answer
                ElseIf TypeOf dialog Is Midarel.IT.SplashWindow Then
                    Dim hotSpot As Rectangle = CType(dialog, Midarel.IT.SplashWindow).ClickableRange
                    Dim center As New Point(hotSpot.X + hotSpot.Width \ 2, hotSpot.Y + hotSpot.Height \ 2)
                    Nested(Sub() GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dialog, {New MouseEventArgs(MouseButtons.Left, 1, center.X, center.Y, 0)}))
                ElseIf TypeOf dialog Is Midarel.IT.PasswordDialog Then
                    Part(Of TextBox)(dialog, "PasswordTextBox").Text = _password
                    Nested(Sub() Part(Of Button)(dialog, "OkActionButton").PerformClick())
                ElseIf TypeOf dialog Is Midarel.IT.WarningDialog Then
                    Part(Of CheckBox)(dialog, "MessageCheckBox").Checked = True
                    Part(Of Button)(dialog, "WarningOkButton").PerformClick()
                End If
            Next
        End Sub

        ''' <summary>Runs an action that opens a dialog; a timer does not tick again while its Tick runs, so a new one answers it.</summary>
        Private Sub Nested(ByVal action As Action)
            Using inner As New Timer With {.Interval = 50}
                AddHandler inner.Tick, AddressOf AnswerOpenDialogs
                inner.Start()
                action()
            End Using
        End Sub

        ''' <summary>Disposes the windows still open (message boxes on the way are answered OK).</summary>
        Public Sub DisposeWindows()
            Answering(DialogResult.OK, Sub()
                                           For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                               open.Dispose()
                                           Next
                                       End Sub)
        End Sub

        ''' <summary>A message text of the program.</summary>
        Public Function Message(ByVal id As Integer) As String
            Return _window.MessageManager.GetMessage(id)
        End Function

    End Class

    Friend Shared Sub WithWindow(ByVal use As Action(Of WindowDriver))
        Dim setup As New AppDomainSetup() With {.ApplicationBase = Program & Path.DirectorySeparatorChar,
                                                .ConfigurationFile = Path.Combine(Program, "MidarelIT.exe.config")}
        Dim domain As AppDomain = AppDomain.CreateDomain("MidarelIT window", Nothing, setup)
        Try
            Dim driver = CType(domain.CreateInstanceFromAndUnwrap(GetType(WindowDriver).Assembly.Location, GetType(WindowDriver).FullName), WindowDriver)
            driver.Show()
            Try
                use(driver)
            Finally
                driver.DisposeWindows()
            End Try
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

#End Region

    ' Start: the systems of the model file, the BMS default (Unicenter, its default model, its
    ' address) and MainWindow's rules for it, also with "Delete specific data"; then ITZ with two of its server types, and Trigen,
    ' whose trend default comes from its BMS options.
    <Fact>
    Public Sub TheWindowShowsTheSystemsModelsAndTheirRules()
        WithWindow(
            Sub(window)
                Assert.Equal("Compliant,ActiveControl2,Unicenter,ITZ,Trigen,V2ActiveControl2,Harris,V2Unicenter,Siserver,DigitalControl", window.Systems())
                Assert.Equal("Unicenter|Unicenter (ActiveControl2 server)|127.0.0.1|TargetSystemModel,IpAddressNetworkBox,PingButton,Initialize,Trend," &
                             "Execute,FullBackup,Restore,Upgrade,DeleteControllerBackup,SearchObjectLogDownload", window.State())
                window.DeleteSpecificData()
                Assert.Equal("Unicenter|Unicenter (ActiveControl2 server)|127.0.0.1|TargetSystemModel,IpAddressNetworkBox,PingButton,Initialize,Trend," &
                             "Report,Icon,Layout,Position,Execute,FullBackup,Restore,Upgrade,DeleteControllerBackup,SearchObjectLogDownload", window.State())
                window.Choose(SystemTypes.Unicenter, 1)
                Assert.Equal("Unicenter|Unicenter (Windows server)|127.0.0.1|TargetSystemModel,IpAddressNetworkBox,PingButton,Restore", window.State())
                window.Choose(SystemTypes.ITZ)
                Assert.Equal("ITZ|ITZ (Unicenter server)|127.0.0.1|TargetSystemModel,PingButton,Upgrade,Download", window.State())
                window.Choose(SystemTypes.ITZ, 3)
                Assert.Equal("ITZ|ITZ (V2Unicenter server)|127.0.0.1|TargetSystemModel,IpAddressNetworkBox,PingButton,Upgrade,Download", window.State())
                window.Choose(SystemTypes.Trigen)
                Assert.Equal("Trigen|Trigen|127.0.0.1|IpAddressNetworkBox,PingButton,Initialize,Trend,Report,Execute,Restore,Upgrade", window.State())
            End Sub)
    End Sub

    ' Ping: four echoes to 127.0.0.1 and the summary; an incomplete address disables Ping (and Execute).
    <Fact>
    Public Sub PingReportsFourRepliesAndNeedsAWholeAddress()
        WithWindow(
            Sub(window)
                Dim report As String() = window.PingReport("127.0.0.1").Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                Assert.Equal(String.Format(window.Message(201), "127.0.0.1"), report(0))
                Assert.Equal(4, report.Count(Function(line) line.StartsWith("Reply from 127.0.0.1:")))
                Assert.Equal(String.Format(window.Message(204), 4, 4, 0, 0.0), report.Last())
                window.ClearLastAddressField()
                Assert.DoesNotContain("PingButton", window.State())
                Assert.DoesNotContain("Execute", window.State())
            End Sub)
    End Sub

    ' Help > About: a wrong password shows message 1601 and leaves secret mode off; the placeholder
    ' the code compares with turns it on (debug window, language menu); choosing the other
    ' language then shows message 105.
    <Fact>
    Public Sub TheAboutBoxPasswordGatesSecretMode()
        WithWindow(
            Sub(window)
                window.About("wrong")
                Assert.Equal({window.Message(1601)}, window.Messages.ToArray())
                Assert.False(window.IsSecretMode())
                Assert.False(window.SecretModeShown())

                window.About("PASSWORD_PLACEHOLDER")
                Assert.True(window.IsSecretMode())
                Assert.True(window.SecretModeShown())

                window.ChooseLanguage("ja")
                Assert.Equal(window.Message(105), window.Messages.Last())
                ' Back to the language the program runs in, so that closing rewrites nothing.
                window.ChooseLanguage("en")
            End Sub)
    End Sub

    ' File > Exit and the exit button ask message 101: Cancel keeps the window, OK closes it.
    <Fact>
    Public Sub ExitAsksFirst()
        WithWindow(
            Sub(window)
                window.Click("ExitToolStripButton", DialogResult.Cancel)
                Assert.Equal({window.Message(101)}, window.Messages.ToArray())
                Assert.True(window.IsOpen())
                window.Click("FileExitToolStripMenuItem", DialogResult.OK)
                Assert.Equal(2, window.Messages.Count)
                Assert.False(window.IsOpen())
            End Sub)
    End Sub

    ' "Specify Folder Name" ticked with no folder: a job does not start, message 102 says why.
    <Fact>
    Public Sub AJobNeedsTheSpecifiedFolderName()
        WithWindow(
            Sub(window)
                window.TickFolderName()
                window.Click("ExecuteToolStripButton")
                Assert.Equal({window.Message(102)}, window.Messages.ToArray())
            End Sub)
    End Sub

    ' The language switch takes effect through AppConfigManager, which rewrites the running
    ' program's "<exe>.config". That file is this test runner's, so the test runs its own check
    ' again in a copy of the runner with a config of the program's keys, and reads that copy.
    <Fact>
    Public Sub ChangingTheLanguageRewritesTheProgramsConfig()
        Dim runner As String = Application.ExecutablePath
        If Environment.GetEnvironmentVariable("MIDAREL_IT_CONFIG_COPY") = runner Then
            Dim manager As New Midarel.IT.Manager.AppConfigManager("en")
            Assert.False(manager.CheckCultureName(CObj("ja")))
            manager.ChangeAppConfig()
            Return
        End If

        Dim copy As String = Path.Combine(Path.GetTempPath(), "midarel-it-config-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(copy)
        For Each part As String In Directory.GetFiles(Path.GetDirectoryName(runner))
            File.Copy(part, Path.Combine(copy, Path.GetFileName(part)))
        Next
        Dim copyRunner As String = Path.Combine(copy, Path.GetFileName(runner))
        Dim config As String = copyRunner & ".config"
        File.Copy(Path.Combine(Root, "MidarelIT", "src", "App.config"), config, True)

        Dim start As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -method ""{2}""", copyRunner, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(GetType(MidarelITTests).Assembly.Location)),
                                                                GetType(MidarelITTests).FullName & "." & NameOf(ChangingTheLanguageRewritesTheProgramsConfig))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("MIDAREL_IT_CONFIG_COPY") = copyRunner
        Using run As Process = Process.Start(start)
            Dim output As String = run.StandardOutput.ReadToEnd()
            run.WaitForExit()
            Assert.True(run.ExitCode = 0, output)
        End Using

        Dim settings = XDocument.Load(config).Root.Element("appSettings").Elements("add").ToDictionary(Function(add) add.Attribute("key").Value, Function(add) add.Attribute("value").Value)
        Assert.Equal("Data\ja\Culture.xml", settings("Culture"))
        Assert.Equal("Data\ja\CorrespondenceModel.xml", settings("CorrespondenceModel"))
        Assert.Equal("Data\ja\System.xml", settings("System"))
        Assert.Equal("Data\Script.xml", settings("Script"))
        Assert.Equal("Data\Patch.txt", settings("Patch"))
        Directory.Delete(copy, True)
    End Sub

End Class
