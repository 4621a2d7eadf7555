Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC
Imports Xunit

''' <summary>
''' A new Compliant file (Compliant local, Compliant mini / Smart) filled through the editor's own handlers: indoor
''' units added, copied and deleted with Operation > 室内機 on the root zone, outdoor units on their lines, then DEF
''' output after the editor's checks (CheckAndRenumber).
''' </summary>
<Collection("controller stand-in")>
Public Class SfcCompliantUnitTests

    Public Class Driver
        Inherits SfcBacnetChillerWifiTests.Driver

        Private WithEvents _answer As New Timer With {.Interval = 50}

        ''' <summary>Message boxes are answered with OK, the model dialogs with their first model.</summary>
        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles _answer.Tick
            For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                If box.GetType().Name = "MessageBoxForm" Then
                    box.DialogResult = DialogResult.OK
                ElseIf TypeOf box Is IndoorModelSelectDialog Then
                    Part(Of FlowLayoutPanel)(box, "pnlIndoorUnit").Controls.OfType(Of RadioButton)().First(Function(radio) radio.Enabled).Checked = True
                    Part(Of Button)(box, "btnOK").PerformClick()
                ElseIf TypeOf box Is OutdoorModelSelectDialog Then
                    Part(Of Button)(box, "btnOK").PerformClick()
                End If
            Next
        End Sub

        ''' <summary>Calls the window's handler of a sheet event or toolbar button with the arguments.</summary>
        Private Shared Sub Handle(ByVal handler As String, ByVal e As EventArgs)
            Dim window = MidarelSFCTests.Driver.Editor()
            window.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, {Nothing, e})
            Application.DoEvents()
        End Sub

        Private Shared Sub Menu(ByVal name As String)
            Part(Of ToolStripMenuItem)(MidarelSFCTests.Driver.Editor(), name).PerformClick()
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Zone tab: a name in each list the units and the tenant take; indoor tab: 室内機 > 新規作成 three times, the first
        ''' unit copied, the second deleted, then each unit's interface, model No., address, name, floor, tenant, area and
        ''' model (dialog); outdoor tab: two units on the first two lines, their combination pasted.
        ''' </summary>
        Public Sub AddUnits()
            _answer.Start()
            Dim window = MidarelSFCTests.Driver.Editor()
            For Each item In {ZoneNameItems.MonthlyReportTenant, ZoneNameItems.Floor, ZoneNameItems.Tenant, ZoneNameItems.Area}
                Part(Of ComboBox)(window, "cmbZoneName").SelectedIndex = item
                Menu("OperationZoneNameNewToolStripMenuItem")
                Type("shtZoneNameSetting", 1, 0, item.ToString())
                If item = ZoneNameItems.Tenant Then Type("shtZoneNameSetting", 3, 0, "MonthlyReportTenant")
            Next
            For i As Integer = 1 To 3
                Menu("OperationIndoorNewToolStripMenuItem")
            Next
            Dim indoor As Sheet = Part(Of Sheet)(window, "shtIndoor")
            indoor.ActivePosition = New Position(IndoorSettingColumns.UnitName, 0)
            Menu("OperationIndoorCopyToolStripMenuItem")
            indoor.ActivePosition = New Position(IndoorSettingColumns.UnitName, 1)
            Menu("OperationIndoorDeleteToolStripMenuItem")
            For row As Integer = 0 To indoor.MaxRows - 1
                For Each cell In {IndoorSettingColumns.InterfaceNo, IndoorSettingColumns.ModelNo}
                    Type("shtIndoor", cell, row, "1")
                Next
                Type("shtIndoor", IndoorSettingColumns.LineAddress, row, CStr(row + 1))
                Type("shtIndoor", IndoorSettingColumns.UnitName, row, "Room" & row)
                For Each cell In {IndoorSettingColumns.Floor, IndoorSettingColumns.Tenant, IndoorSettingColumns.Area}
                    Type("shtIndoor", cell, row, cell.ToString())
                Next
                indoor.ActivePosition = New Position(IndoorSettingColumns.ModelName, row)
                Handle("shtIndoor_CellClick", New ClickEventArgs(IndoorSettingColumns.ModelName, row))
            Next
            Clipboard.SetText("Outdoor 10HP")
            For row As Integer = 0 To 1
                Handle("tsbOutdoorNew_Click", EventArgs.Empty)
                Type("shtOutdoor", OutdoorSettingColumns.InterfaceNo, row, "1")
                Type("shtOutdoor", OutdoorSettingColumns.LineAddress, row, CStr(row + 1))
                Type("shtOutdoor", OutdoorSettingColumns.UnitName, row, "Out" & row)
                Part(Of Sheet)(window, "shtOutdoor").ActivePosition = New Position(OutdoorSettingColumns.CombinationModel, row)
                Handle("shtOutdoor_KeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
            Next
            _answer.Stop()
        End Sub

    End Class

    ' New file -> units through the editor's items and dialogs -> DEF output: first the checks stop at the maximum indoor
    ' count left empty (their message); once typed, the files hold the units and the project name, and the saved file opens.
    <Theory>
    <InlineData(Midarel.SystemTypes.ConventionalLocal)>
    <InlineData(Midarel.SystemTypes.ConventionalMini)>
    Public Sub DefOutputHoldsTheUnitsAddedInTheEditor(ByVal type As Midarel.SystemTypes)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Dim file As String = Path.Combine(folder, "compliant.mrs")
        MidarelSFCTests.WithProgram(
            Sub(program As Driver)
                Try
                    program.Choice = type
                    program.Start()
                    CType(program, MidarelSFCTests.Driver).CreateNew()
                    program.Type("shtSystem", 0, SystemSettingRows.ProjectName, "Tower")
                    program.Type("shtServerSetting", ServerSettingColumns.IPAddress, 14, "192.168.10.20")
                    program.AddUnits()
                    Assert.Equal("ApplicationException: There are more indoor units than the number set.", Assert.Throws(Of InvalidOperationException)(Function() program.OutputDef(folder)).Message)
                    program.Type("shtSystem", 0, SystemSettingRows.MaximumIndoor, "3")
                    program.OutputDef(folder)
                    program.SaveAndClose(file)
                    Assert.Equal("Tower", program.Reopen(file, SystemSettingRows.ProjectName))
                Finally
                    program.Quit()
                End Try
            End Sub)
        Assert.Matches("^\d+,Room0,Cassette 2\.8kW\r\n\d+,Room1,Cassette 2\.8kW\r\n\d+,Room2,Cassette 2\.8kW\r\n$", System.IO.File.ReadAllText(Path.Combine(folder, "INDOOR.DEF")))
        Assert.StartsWith("Out0,Outdoor 10HP" & vbCrLf & "Out1,Outdoor 10HP" & vbCrLf, System.IO.File.ReadAllText(Path.Combine(folder, "OUTDOOR.DEF")))
        Assert.StartsWith("ProjectName=Tower", System.IO.File.ReadAllText(Path.Combine(folder, "SETTING.DEF")))
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(System.IO.File.ReadAllText(file), "<UnitName>Room\d</UnitName>").Count)
        Directory.Delete(folder, True)
    End Sub

End Class
