Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC
Imports Xunit

''' <summary>
''' A new MidarelSFC file of each shipped system type filled as a user does: the rows its checks require,
''' indoor units added, copied and deleted with Operation > 室内機 (Web: into a zone added under the root, every other
''' type on the root zone), outdoor units, their models from the model dialogs; then save, open and DEF output.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcIndoorUnitTests

    Public Class UnitDriver
        Inherits SfcBacnetChillerWifiTests.Driver

        Private WithEvents _answer As New Timer With {.Interval = 50}
        Private _boxes As Integer
        Private _count As String
        Private _tenants As Queue(Of String)
        Private _deleteFirst As Boolean

        ''' <summary>
        ''' Message boxes are answered with OK and counted, the model dialogs with their first model (the indoor one: its first
        ''' model type), the copy dialog with the count typed, the tenant name dialog with the next tenant; the tenant dialog's
        ''' work is posted, so that this timer answers the dialogs it opens.
        ''' </summary>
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
                ElseIf TypeOf box Is UnitCopyDialog Then
                    Part(Of NumericUpDown)(box, "nudUnitCount").Text = _count
                    Part(Of Button)(box, "btnOK").PerformClick()
                ElseIf TypeOf box Is DemandNameSettingDialog Then
                    Part(Of TextBox)(box, "DemandNameTextBox").Text = _tenants.Dequeue()
                    Part(Of Button)(box, "OkActionButton").PerformClick()
                ElseIf TypeOf box Is TenantSettingDialog AndAlso _tenants IsNot Nothing AndAlso box.Tag Is Nothing Then
                    box.Tag = _tenants
                    box.BeginInvoke(New Action(Sub() AssignLastTenant(box)))
                End If
            Next
        End Sub

        ''' <summary>
        ''' In the tenant dialog: the tenants added with Tree > 新規追加, the last one (selected) given to the first zone below
        ''' the root by a click on its label, then File > 保存 and 閉じる.
        ''' </summary>
        Private Sub AssignLastTenant(ByVal dialog As Form)
            For Each name As String In _tenants.ToList()
                Part(Of ToolStripMenuItem)(dialog, "TreeAppendToolStripMenuItem").PerformClick()
            Next
            Dim tree As TreeView = Part(Of TreeView)(dialog, "ZoneTreeView")
            tree.Nodes(0).Expand()
            Dim zone As TreeNode = tree.Nodes(0).Nodes(0)
            dialog.GetType().GetMethod("ZoneTreeView_NodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dialog,
                {tree, New TreeNodeMouseClickEventArgs(zone, MouseButtons.Left, 1, zone.Bounds.X + 1, zone.Bounds.Y + zone.Bounds.Height \ 2)})
            If _deleteFirst Then
                Part(Of ComboBox)(dialog, "cmbDemandList").SelectedIndex = 0
                Part(Of ToolStripMenuItem)(dialog, "TreeDeleteToolStripMenuItem").PerformClick()
            End If
            Part(Of ToolStripMenuItem)(dialog, "FileSaveToolStripMenuItem").PerformClick()
            Part(Of ToolStripMenuItem)(dialog, "FileExitToolStripMenuItem").PerformClick()
        End Sub

        ''' <summary>Operation > 請求先別空調機振り分け with the tenants added and the last one given to the first zone (then the first one deleted).</summary>
        Public Sub AssignTenants(ByVal deleteFirst As Boolean, ByVal ParamArray names As String())
            _tenants = New Queue(Of String)(names)
            _deleteFirst = deleteFirst
            Handle("OperationFilteringToolStripMenuItem", Nothing)
        End Sub

        ''' <summary>Clicks the window's menu item (e Nothing; it must be enabled, as for a user) or calls its handler of a sheet event or toolbar button.</summary>
        Private Shared Sub Handle(ByVal handler As String, ByVal e As EventArgs)
            Dim window = MidarelSFCTests.Driver.Editor()
            If e Is Nothing Then
                Dim item As ToolStripMenuItem = Part(Of ToolStripMenuItem)(window, handler)
                Assert.True(item.Enabled, handler)
                item.PerformClick()
            Else
                window.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, {Nothing, e})
            End If
            Application.DoEvents()
        End Sub

        ''' <summary>Types into the cell where a user can (an enabled cell of a shown column).</summary>
        Private Sub TypeWhereShown(ByVal sheetName As String, ByVal column As Integer, ByVal row As Integer, ByVal text As String)
            Dim sheet As Sheet = Part(Of Sheet)(MidarelSFCTests.Driver.Editor(), sheetName)
            If sheet.Columns(column).Hidden OrElse Not sheet(column, row).Enabled Then Return
            Type(sheetName, column, row, text)
        End Sub

        ''' <summary>
        ''' The system rows shown and empty (project name, local ID, code language, default gateway as typed; the others 1),
        ''' the server row's addresses, proxy and one TCS-net line where shown (not on the Touch screen row 9, which starts
        ''' with it); a floor, tenant (with its monthly report tenant) and area name.
        ''' </summary>
        Public Sub Fill(ByVal serverRow As Integer)
            _answer.Start()
            Dim window = MidarelSFCTests.Driver.Editor()
            Dim system As Sheet = Part(Of Sheet)(window, "shtSystem")
            Dim typed As New Dictionary(Of Integer, String) From {{SystemSettingRows.ProjectName, "Tower"}, {SystemSettingRows.LocalID, "4711"},
                {SystemSettingRows.CodeFileAndTreeLanguage, "English"}, {SystemSettingRows.DefaultGatewayAddress, "192.168.10.1"}}
            For Each row As Integer In Enumerable.Range(0, system.MaxRows).Where(Function(r) Not system.Rows(r).Hidden AndAlso system.Rows(r).Enabled AndAlso system(0, r).Text.Replace("_", "").Trim(" "c, "."c) = "").ToList()
                Type("shtSystem", 0, row, If(typed.ContainsKey(row), typed(row), "1"))
            Next
            For Each cell In {"2=192.168.10.20", "3=255.255.255.0", "4=192.168.10.1", "8=proxy"}
                TypeWhereShown("shtServerSetting", CInt(cell.Split("="c)(0)), serverRow, cell.Split("="c)(1))
            Next
            If serverRow <> 9 Then TypeWhereShown("shtServerSetting", ServerSettingColumns.TcsNetCount, serverRow, "1")
            For Each item In {ZoneNameItems.MonthlyReportTenant, ZoneNameItems.Floor, ZoneNameItems.Tenant, ZoneNameItems.Area}
                Part(Of ComboBox)(window, "cmbZoneName").SelectedIndex = item
                Handle("OperationZoneNameNewToolStripMenuItem", Nothing)
                Type("shtZoneNameSetting", 1, 0, item.ToString())
                If item = ZoneNameItems.Tenant Then Type("shtZoneNameSetting", 3, 0, "MonthlyReportTenant")
            Next
        End Sub

        ''' <summary>Types the address into the server row; returns the address server 1 holds and the message boxes shown so far.</summary>
        Public Function TypeServerAddress(ByVal address As String) As String
            Type("shtServerSetting", ServerSettingColumns.IPAddress, 1, address)
            Return MidarelSFCTests.Driver.Editor().Settings.ServerSettings(1).IPAddress.Replace(" ", "") & "|" & _boxes
        End Function

        ''' <summary>
        ''' The root zone selected (Web: a zone added under it with the tree's menu, then selected). The indoor units (three new, the first copied, the second
        ''' deleted; interface 1, address, name Room0-2, floor, tenant, area, model) and two outdoor units (interface 1,
        ''' address, name Out0-1, model, its name pasted into Combination); the indoor count where shown.
        ''' </summary>
        Public Sub AddUnits()
            Dim window = MidarelSFCTests.Driver.Editor()
            Dim tree As TreeView = Part(Of TreeView)(window, "ZoneTreeView")
            tree.SelectedNode = tree.Nodes(0)
            Handle("ZoneTreeView_AfterSelect", New TreeViewEventArgs(tree.SelectedNode))
            If window.Settings.SystemType = Midarel.SystemTypes.Web Then
                Handle("ZoneAppendToolStripMenuItem", Nothing)
                tree.SelectedNode.EndEdit(False)
                Handle("ZoneTreeView_AfterSelect", New TreeViewEventArgs(tree.SelectedNode))
            End If
            For i As Integer = 1 To 3
                Handle("OperationIndoorNewToolStripMenuItem", Nothing)
            Next
            Dim indoor As Sheet = Part(Of Sheet)(window, "shtIndoor")
            indoor.ActivePosition = New Position(IndoorSettingColumns.UnitName, 0)
            Handle("OperationIndoorCopyToolStripMenuItem", Nothing)
            indoor.ActivePosition = New Position(IndoorSettingColumns.UnitName, 1)
            Handle("OperationIndoorDeleteToolStripMenuItem", Nothing)
            For row As Integer = 0 To indoor.MaxRows - 1
                For Each cell In {IndoorSettingColumns.InterfaceNo, IndoorSettingColumns.ModelNo}
                    TypeWhereShown("shtIndoor", cell, row, "1")
                Next
                Type("shtIndoor", IndoorSettingColumns.LineAddress, row, CStr(row + 1))
                Type("shtIndoor", IndoorSettingColumns.UnitName, row, "Room" & row)
                For Each cell In {IndoorSettingColumns.Floor, IndoorSettingColumns.Tenant, IndoorSettingColumns.Area}
                    TypeWhereShown("shtIndoor", cell, row, cell.ToString())
                Next
                indoor.ActivePosition = New Position(IndoorSettingColumns.ModelName, row)
                Handle("shtIndoor_CellClick", New ClickEventArgs(IndoorSettingColumns.ModelName, row))
            Next
            Dim outdoor As Sheet = Part(Of Sheet)(window, "shtOutdoor")
            Clipboard.SetText("Outdoor 10HP")
            For row As Integer = 0 To 1
                Handle("tsbOutdoorNew_Click", EventArgs.Empty)
                TypeWhereShown("shtOutdoor", OutdoorSettingColumns.InterfaceNo, row, "1")
                Type("shtOutdoor", OutdoorSettingColumns.LineAddress, row, CStr(row + 1))
                Type("shtOutdoor", OutdoorSettingColumns.UnitName, row, "Out" & row)
                outdoor.ActivePosition = New Position(OutdoorSettingColumns.ModelName, row)
                Handle("shtOutdoor_CellClick", New ClickEventArgs(OutdoorSettingColumns.ModelName, row))
                outdoor.ActivePosition = New Position(OutdoorSettingColumns.CombinationModel, row)
                Handle("shtOutdoor_KeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
            Next
            If Not Part(Of Sheet)(window, "shtSystem").Rows(SystemSettingRows.MaximumIndoor).Hidden Then Type("shtSystem", 0, SystemSettingRows.MaximumIndoor, "3")
        End Sub

        ''' <summary>
        ''' The Indoor tab shown, its first row current and no cell clicked: 下へ twice and 上へ, then マルチコピー with the count typed in
        ''' its dialog and OK, the maximum indoor count raised to the units; returns the message boxes shown meanwhile.
        ''' </summary>
        Public Function DownAndMultiCopy(ByVal count As String) As Integer
            Dim window = MidarelSFCTests.Driver.Editor()
            Dim boxes As Integer = _boxes
            Part(Of TabControl)(window, "tabSetting").SelectedTab = Part(Of TabPage)(window, "IndoorTabPage")
            Application.DoEvents()
            Handle("OperationIndoorDownToolStripMenuItem", Nothing)
            Handle("OperationIndoorDownToolStripMenuItem", Nothing)
            Handle("OperationIndoorUpToolStripMenuItem", Nothing)
            _count = count
            Handle("OperationIndoorMultiCopyToolStripMenuItem", Nothing)
            Type("shtSystem", 0, SystemSettingRows.MaximumIndoor, CStr(Part(Of Sheet)(window, "shtIndoor").MaxRows))
            Return _boxes - boxes
        End Function

        ''' <summary>Brings the tab page and the pages holding it to the front, as a user's clicks on their tabs do.</summary>
        Private Shared Sub ShowTab(ByVal pageName As String)
            Dim window = MidarelSFCTests.Driver.Editor()
            Dim pages As New Stack(Of TabPage)({Part(Of TabPage)(window, pageName)})
            While pages.Peek().Parent.Parent IsNot window
                pages.Push(CType(pages.Peek().Parent.Parent, TabPage))
            End While
            For Each page In pages
                CType(page.Parent, TabControl).SelectedTab = page
            Next
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' The server row's Digital I/O 2 and Pulse 1 (where shown), the Interface Setting tab opened: door lock on the input
        ''' row, fire alarm on the next, a power meter with its constant on the first pulse channel (where shown); then the first
        ''' unit's door lock, fire alarm and power meter cells set to the channel each offers (where enabled).
        ''' </summary>
        Public Sub LinkChannels(ByVal serverRow As Integer, ByVal inputRow As Integer, ByVal inputFunction As String, ByVal otherInputRow As Integer)
            Dim window = MidarelSFCTests.Driver.Editor()
            TypeWhereShown("shtServerSetting", ServerSettingColumns.DigitalIOCount, serverRow, "2")
            TypeWhereShown("shtServerSetting", ServerSettingColumns.PulseCount, serverRow, "1")
            ShowTab("InterfaceSettingTabPage")
            Type("shtInterfaceSettingDio", 0, inputRow, inputFunction)
            Type("shtInterfaceSettingDio", 0, otherInputRow, "Fire alarm")
            If Not Part(Of Sheet)(window, "shtInterfaceSettingPulse").Rows(0).Hidden Then
                Type("shtInterfaceSettingPulse", 0, 0, "Power meter")
                Type("shtInterfaceSettingPulse", 1, 0, "0.5")
            End If
            Dim indoor As Sheet = Part(Of Sheet)(window, "shtIndoor")
            For Each column In {IndoorSettingColumns.DoorLockChannel, IndoorSettingColumns.FireAlarmChannel, IndoorSettingColumns.PowerMeterChannel}
                If Not indoor(column, 0).Enabled Then Continue For
                Dim offered = CType(indoor(column, 0).Editor, Editors.SuperiorComboEditor).Items.Cast(Of Editors.ComboItem)().Last()
                Type("shtIndoor", column, 0, offered.Content.ToString())
            Next
        End Sub

        ''' <summary>
        ''' The gateway's Digital I/O 1 with its first channel a security input, contact A (Interface Setting tab); ControlCommunication >
        ''' link: a fire alarm and a power outage link added (server 1, signals 1 and 2) and a second fire alarm link (server 2,
        ''' signal 3), so that the fire alarm tab has two columns; then on the ControlIndoor tabs of their kinds the first unit
        ''' linked to the first column with the setup button.
        ''' </summary>
        Public Sub LinkControlSignals()
            Type("shtServerSetting", ServerSettingColumns.DigitalIOCount, 1, "1")
            ShowTab("InterfaceSettingTabPage")
            Dim dio As Sheet = Part(Of Sheet)(MidarelSFCTests.Driver.Editor(), "shtInterfaceSettingDio")
            Dim first As Integer = Enumerable.Range(0, dio.MaxRows).First(Function(row) Not dio.Rows(row).Hidden)
            Type("shtInterfaceSettingDio", 0, first, "Security")
            Type("shtInterfaceSettingDio", 1, first, "Contact A (NO)")
            Dim links As Sheet = Part(Of Sheet)(MidarelSFCTests.Driver.Editor(), "ControlLinkSheet")
            For Each link In {"Fire alarm", "Power outage", "Fire alarm"}
                Click("ControlLinkAddButton")
                Dim row As Integer = links.MaxRows - 1
                For Each cell In {"1=" & (row \ 2 + 1), "2=" & (row + 1), "6=" & link, "7=" & link}
                    Type("ControlLinkSheet", CInt(cell.Split("="c)(0)), row, cell.Split("="c)(1))
                Next
            Next
            For Each kind In {"FireAlarm", "PowerOutage", "Security"}
                ShowTab("Control" & kind & "TabPage")
                Part(Of Sheet)(MidarelSFCTests.Driver.Editor(), "Control" & kind & "Sheet").ActivePosition = New Position(5, 0)
                Click("ControlSetupActionButton")
            Next
        End Sub

    End Class

    ''' <summary>A new file of the model through File > New, then use in the program's domain.</summary>
    Friend Shared Sub WithNewFile(ByVal system As Midarel.SystemTypes, ByVal model As Integer, ByVal use As Action(Of UnitDriver))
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

    ' A new file of each type: the shown system rows left empty are the checker's message; then those rows, the server
    ' address and the units entered with the editor's items and dialogs -> DEF output after the checks holds the units
    ' and values as the new rows show them (no File write picked); the saved file keeps the units and opens with its local ID.
    <Theory>
    <InlineData(Midarel.SystemTypes.MultiLocal, 1, 9, "(?s)\d+,Room0,Cassette 2\.8kW,1,1,0,0,0,0\r\n\d+,Room1,Cassette 2\.8kW,1,2,0,0,0,0\r\n\d+,Room2,Cassette 2\.8kW,1,3,0,0,0,0\r\n.*Out0,Outdoor 10HP,1,1,0\r\nOut1,Outdoor 10HP,1,2,0.*ProjectName=Tower\r\nAddress=192\.168\.10\.20\r\nLevel1=Floor\r\n", "")>
    <InlineData(Midarel.SystemTypes.DualLocal, 1, 9, "(?s)\d+,Room0,Cassette 2\.8kW,1,1,0,0,0,0\r\n\d+,Room1,Cassette 2\.8kW,1,2,0,0,0,0\r\n\d+,Room2,Cassette 2\.8kW,1,3,0,0,0,0\r\n.*Out0,Outdoor 10HP,1,1,0\r\nOut1,Outdoor 10HP,1,2,0", "")>
    <InlineData(Midarel.SystemTypes.ConventionalLocal, 1, 14, "(?s)\d+,Room0,Cassette 2\.8kW,1,1,0,0,0,0\r\n\d+,Room1,Cassette 2\.8kW,1,2,0,0,0,0\r\n\d+,Room2,Cassette 2\.8kW,1,3,0,0,0,0\r\n.*Out0,Outdoor 10HP,1,1,0\r\nOut1,Outdoor 10HP,1,2,0.*ProjectName=Tower\r\nLevel1=Floor\r\n", "")>
    <InlineData(Midarel.SystemTypes.ConventionalMini, 1, 14, "(?s)\d+,Room0,Cassette 2\.8kW,1,1,0,0,0,0\r\n\d+,Room1,Cassette 2\.8kW,1,2,0,0,0,0\r\n\d+,Room2,Cassette 2\.8kW,1,3,0,0,0,0\r\n.*Out0,Outdoor 10HP,1,1,0\r\nOut1,Outdoor 10HP,1,2,0.*ProjectName=Tower", "")>
    <InlineData(Midarel.SystemTypes.Web, 1, 0, "(?s)^1,Room0,Cassette 2\.8kW,1,1,0,0,0,0\r?\n2,Room1,Cassette 2\.8kW,1,2,0,0,0,0\r?\n3,Room2,Cassette 2\.8kW,1,3,0,0,0,0\r?\n.*Out0,Outdoor 10HP,1,1,0.*ProjectName,Tower\r?\nLevel1,Floor\r?\n", "")>
    <InlineData(Midarel.SystemTypes.BACnet, 1, 1, "(?s)\n1\tRoom0\t.*\n2\tRoom1\t.*\n3\tRoom2\t", "")>
    <InlineData(Midarel.SystemTypes.BACnet, 2, 1, "(?s)\n1\tRoom0\t.*\n2\tRoom1\t.*\n3\tRoom2\t.*address 192\.168\.10\.20", "")>
    <InlineData(Midarel.SystemTypes.BACnet, 4, 1, "(?s)\n1\tRoom0\t.*\n2\tRoom1\t.*\n3\tRoom2\t.*address 192\.168\.10\.20", "")>
    <InlineData(Midarel.SystemTypes.ChillerRemote, 1, 1, "(?s)LocalID=4711.*Address=192\.168\.10\.20/24", "4711")>
    <InlineData(Midarel.SystemTypes.MultiRemote, 1, 1, "(?s)Address=192\.168\.10\.20/24.*,1,1\r?\n.*,1,2\r?\n.*,1,3\r?\n", "4711")>
    <InlineData(Midarel.SystemTypes.WifiControl, 1, 1, "(?s)\n1,Room0\r?\n2,Room1\r?\n3,Room2\r?\n.*address 192\.168\.10\.20\r?\nnetmask 255\.255\.255\.0.*Tower", "")>
    Public Sub DefOutputHoldsTheUnitsAddedInTheEditor(ByVal system As Midarel.SystemTypes, ByVal model As Integer, ByVal serverRow As Integer, ByVal written As String, ByVal localId As String)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(folder, "units.set")
        WithNewFile(system, model,
                    Sub(program)
                        Assert.StartsWith("InadequateInputException", Assert.Throws(Of InvalidOperationException)(Function() program.OutputDef(folder)).Message)
                        program.Fill(serverRow)
                        program.AddUnits()
                        Assert.Matches(written, String.Join(vbLf, program.OutputDef(folder).Split(","c).Select(Function(name) IO.File.ReadAllText(Path.Combine(folder, name)))))
                        program.SaveAndClose(file)
                        Assert.Equal(localId, program.Reopen(file, SystemSettingRows.LocalID))
                    End Sub)
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(file), "<UnitName>Room\d</UnitName>").Count)
        Directory.Delete(folder, True)
    End Sub

    ' Web: two tenants added in the tenant dialog are listed at once, the second given to the zone of the three units
    ' (and the first deleted, so the second and its units take number 1); saved and opened again, DEF output's OWNER.CSV
    ' lists the tenants and OWNER_INDOOR.CSV the units with theirs.
    <Theory>
    <InlineData(False, "1,Alpha" & vbCrLf & "2,Beta" & vbCrLf, "^1,2\r\n2,2\r\n3,2\r\n$")>
    <InlineData(True, "1,Beta" & vbCrLf, "^1,1\r\n2,1\r\n3,1\r\n$")>
    Public Sub TenantAssignmentReachesDefOutput(ByVal deleteFirst As Boolean, ByVal owners As String, ByVal units As String)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(folder, "units.set")
        WithNewFile(Midarel.SystemTypes.Web, 1,
                    Sub(program)
                        program.Fill(0)
                        program.AddUnits()
                        program.AssignTenants(deleteFirst, "Alpha", "Beta")
                        program.SaveAndClose(file)
                        program.Reopen(file, SystemSettingRows.LocalID)
                        program.OutputDef(folder)
                    End Sub)
        Assert.Equal(owners, IO.File.ReadAllText(Path.Combine(folder, "OWNER.CSV")))
        Assert.Matches(units, IO.File.ReadAllText(Path.Combine(folder, "OWNER_INDOOR.CSV")))
        Directory.Delete(folder, True)
    End Sub

    ' A file of three units opened again, the Indoor tab shown with no cell clicked: 下へ twice moves the
    ' first unit to the bottom and 上へ back above the third, マルチコピー with a typed count of 2 copies the moved unit twice
    ' (names counted on from Room0), without a message; DEF output holds the three in their new order and the copies after them.
    <Fact>
    Public Sub DownAndMultiCopyWorkOnTheRowShownCurrent()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(folder, "units.set")
        WithNewFile(Midarel.SystemTypes.MultiLocal, 1,
                    Sub(program)
                        program.Fill(9)
                        program.AddUnits()
                        program.SaveAndClose(file)
                        program.Reopen(file, SystemSettingRows.LocalID)
                        Assert.Equal(0, program.DownAndMultiCopy("2"))
                        program.OutputDef(folder)
                        Assert.Matches("^1,Room1,.*\r\n2,Room0,.*\r\n3,Room2,.*\r\n4,Room1,.*\r\n5,Room2,", IO.File.ReadAllText(Path.Combine(folder, "INDOOR.DEF")))
                    End Sub)
        Directory.Delete(folder, True)
    End Sub

    ' A new file of each family: the server row's Digital I/O 2 and Pulse 1, door lock and fire alarm on an input of each
    ' box, a power meter on the first pulse channel, the first unit's cells set to them; saved and opened -> the interface
    ' files hold the channels and the unit file the unit's channels.
    <Theory>
    <InlineData(Midarel.SystemTypes.MultiLocal, 9, 54, 78, "(?s)INDOOR\.DEF:\n1,Room0,Cassette 2\.8kW,1,1,0,1,1,1\r\n.*INTERFACE_FIRE\.DEF:\n1,110,0\r?\n.*INTERFACE_LOCK\.DEF:\n1,110,0\r?\n.*INTERFACE_POWER\.DEF:\n1,WHE-1-1_1,0\.5\r?\n")>
    <InlineData(Midarel.SystemTypes.ConventionalLocal, 14, 0, 12, "(?s)INDOOR\.DEF:\n1,Room0,Cassette 2\.8kW,1,1,0,1,1,1\r\n.*INTERFACE_FIRE\.DEF:\n1,112,1\r?\n.*INTERFACE_LOCK\.DEF:\n1,111,1\r?\n.*INTERFACE_POWER\.DEF:\n1,111,1\r?\n.*SETTING\.DEF:.*Contacts\r\nContact 1\r\n")>
    <InlineData(Midarel.SystemTypes.Web, 0, 0, 12, "(?s)INDOOR\.CSV:\n1,Room0,Cassette 2\.8kW,1,1,0,1,2,1\r\n.*INTERFACE_DIO_INPUT\.CSV:\n1,1,1,DIO-1-1_IN-1\r\n2,2,1,DIO-1-2_IN-1\r\n\n.*INTERFACE_PULSE\.CSV:\n1,1,1,WHE-1-1_1,0\.5\r\n\n")>
    Public Sub ChannelsGivenAFunctionAndTheirUnitsReachDefOutput(ByVal system As Midarel.SystemTypes, ByVal serverRow As Integer, ByVal inputRow As Integer, ByVal otherInputRow As Integer, ByVal written As String)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(MidarelITDeviceTests.NewFolder(), "channels.set")
        WithNewFile(system, 1,
                    Sub(program)
                        program.Fill(serverRow)
                        program.AddUnits()
                        program.LinkChannels(serverRow, inputRow, "Electric lock", otherInputRow)
                        program.SaveAndClose(file)
                        program.Reopen(file, 0)
                        Assert.Matches(written, String.Join(vbLf, program.OutputDef(folder).Split(","c).Select(Function(name) name & ":" & vbLf & IO.File.ReadAllText(Path.Combine(folder, name)))))
                    End Sub)
        Directory.Delete(folder, True)
        Directory.Delete(Path.GetDirectoryName(file), True)
    End Sub

    ' BACnet interface: a security input on the gateway's first digital I/O channel, a fire alarm and a power outage link,
    ' the first unit linked to each on the ControlIndoor tabs; saved and opened -> the unit keeps both links, control_dio.xml
    ' holds the channel, control_link.xml the links and control_indoor.xml the unit under each input.
    <Fact>
    Public Sub UnitLinkedToControlSignalsReachesTheOutput()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(MidarelITDeviceTests.NewFolder(), "links.set")
        WithNewFile(Midarel.SystemTypes.BACnet, 1,
                    Sub(program)
                        program.Fill(1)
                        program.AddUnits()
                        program.LinkControlSignals()
                        program.SaveAndClose(file)
                        program.Reopen(file, 0)
                        program.OutputDef(folder)
                    End Sub)
        Assert.Matches("(?s)<UnitName>Room0</UnitName>.*<FireAlarm>\s*<ControlInputEntity>\s*<InputType>Link</InputType>\s*<Level>1</Level>.*<LinkNo>1</LinkNo>.*<PowerOutage>\s*<ControlInputEntity>\s*<InputType>Link</InputType>\s*<Level>1</Level>.*<LinkNo>2</LinkNo>.*<UnitName>Room1</UnitName>", IO.File.ReadAllText(file))
        Assert.Matches("(?s)function=""FireAlarm"" server=""1"" signal=""1"".*function=""FireAlarm"" server=""2"" signal=""3"".*function=""PowerOutage"" server=""1"" signal=""2""", IO.File.ReadAllText(Path.Combine(folder, "control_link.xml")))
        Assert.Matches("(?s)<interlock kind=""FireAlarm"" device=""1"" object=""1"">\s*<unit no=""1"" />\s*</interlock>\s*<interlock kind=""PowerOutage"" device=""1"" object=""2"">\s*<unit no=""1"" />\s*</interlock>\s*<interlock kind=""Security"" device=""1"" object=""1"">\s*<unit no=""1"" />", IO.File.ReadAllText(Path.Combine(folder, "control_indoor.xml")))
        Assert.Contains("<dio function=""Security"" interface=""1"" channels=""1:NO;"" />", IO.File.ReadAllText(Path.Combine(folder, "control_dio.xml")))
        Directory.Delete(folder, True)
        Directory.Delete(Path.GetDirectoryName(file), True)
    End Sub

End Class
