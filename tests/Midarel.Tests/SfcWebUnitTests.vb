Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.Manager
Imports Xunit

''' <summary>
''' A new MidarelSFC file of the Web system type (issue 27): a zone added under the root, indoor units added
''' into it with the editor's Operation > 室内機 > 新規作成, through the checks and DEF output.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcWebUnitTests

    Public Class WebDriver
        Inherits MidarelSFCTests.Driver

        Private Shared Sub Type(ByVal sheetName As String, ByVal column As Integer, ByVal row As Integer, ByVal text As String)
            Dim sheet As Sheet = Part(Of Sheet)(Editor(), sheetName)
            sheet.ActivePosition = New Position(column, row)
            If Not sheet.ActiveCell.Enabled Then Return ' as a user, who can't type there
            sheet.EditState = True
            sheet.ActiveCell.Text = text
            sheet.EditState = False
            Application.DoEvents()
        End Sub

        ''' <summary>A click on the model name cell of the sheet's row (the model dialog it opens is answered by the timer).</summary>
        Private Shared Sub ChooseModel(ByVal sheetName As String, ByVal column As Integer, ByVal row As Integer)
            Dim window = Editor()
            Part(Of Sheet)(window, sheetName).ActivePosition = New Position(column, row)
            window.GetType().GetMethod(sheetName & "_CellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, {Nothing, New ClickEventArgs(column, row)})
        End Sub

        ''' <summary>
        ''' The web server row (addresses, one TCS-net line, proxy) and the system rows typed; a zone added under the
        ''' root with the tree's menu; two units added into it by 室内機 > 新規作成, each with an address, model No., name
        ''' and the first model of the model dialog; an outdoor unit by 室外機 > 新規作成 (address, name, model, the model
        ''' name pasted into Combination, File write); then the editor's checks (CheckAndRenumber) and the Web file
        ''' manager's DEF output into folder, as File > DEF output runs them. Returns "level of the selected zone,its units".
        ''' </summary>
        Public Function AddUnitsAndOutput(ByVal folder As String) As String
            Dim window = Editor()
            For Each cell In {"2=192.168.10.20", "3=255.255.255.0", "4=192.168.10.1", "5=1", "8=proxy"}
                Type("shtServerSetting", CInt(cell.Split("="c)(0)), 0, cell.Split("="c)(1))
            Next
            Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.ProjectName, "Tower")
            Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.DefaultGatewayAddress, "192.168.10.1")
            Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.SystemModel, "Web")
            Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.MaximumIndoor, "2")
            Dim tree As TreeView = Part(Of TreeView)(window, "ZoneTreeView")
            tree.SelectedNode = tree.Nodes(0)
            Part(Of ToolStripMenuItem)(window, "ZoneAppendToolStripMenuItem").PerformClick()
            tree.SelectedNode.EndEdit(False)
            Using ok As New Timer With {.Interval = 50, .Enabled = True}
                AddHandler ok.Tick, Sub()
                                        For Each dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f Is Midarel.SFC.IndoorModelSelectDialog OrElse TypeOf f Is Midarel.SFC.OutdoorModelSelectDialog).ToList()
                                            If TypeOf dialog Is Midarel.SFC.IndoorModelSelectDialog Then Part(Of FlowLayoutPanel)(dialog, "pnlIndoorUnit").Controls.OfType(Of RadioButton)().First(Function(radio) radio.Enabled).Checked = True
                                            Part(Of Button)(dialog, "btnOK").PerformClick()
                                        Next
                                    End Sub
                For row As Integer = 0 To 1
                    Part(Of ToolStripMenuItem)(window, "OperationIndoorNewToolStripMenuItem").PerformClick()
                    Type("shtIndoor", Midarel.SFC.IndoorSettingColumns.LineAddress, row, CStr(row + 1))
                    Type("shtIndoor", Midarel.SFC.IndoorSettingColumns.ModelNo, row, "1")
                    Type("shtIndoor", Midarel.SFC.IndoorSettingColumns.UnitName, row, "Room" & row)
                    ChooseModel("shtIndoor", Midarel.SFC.IndoorSettingColumns.ModelName, row)
                Next
                Part(Of ToolStripMenuItem)(window, "OperationOutdoorNewToolStripMenuItem").PerformClick()
                Type("shtOutdoor", Midarel.SFC.OutdoorSettingColumns.LineAddress, 0, "1")
                Type("shtOutdoor", Midarel.SFC.OutdoorSettingColumns.UnitName, 0, "Out0")
                ChooseModel("shtOutdoor", Midarel.SFC.OutdoorSettingColumns.ModelName, 0)
            End Using
            Dim outdoor As Sheet = Part(Of Sheet)(window, "shtOutdoor")
            ' The Combination column takes a model name pasted into it (the sheet's own Ctrl+V ends with this write).
            outdoor(Midarel.SFC.OutdoorSettingColumns.CombinationModel, 0).Value = outdoor(Midarel.SFC.OutdoorSettingColumns.ModelName, 0).Text
            outdoor(Midarel.SFC.OutdoorSettingColumns.FileWrite, 0).Value = Midarel.Permissions.Enable
            Try
                window.GetType().GetMethod("CheckAndRenumber", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, Nothing)
            Catch ex As TargetInvocationException
                Throw New ApplicationException(ex.InnerException.ToString()) ' a sheet check's exception holds the sheet, which can't leave the program's domain
            End Try
            Call New FileManagerFactory().GetFileManager(window.SystemDefault, window.Settings, window.Parameter.EquipmentEntity).OutputFiles(folder)
            Return tree.SelectedNode.Level & "," & DirectCast(tree.SelectedNode.Tag, Midarel.Entity.ZoneComposite).GetIndoorList().Count
        End Function

    End Class

    ' New Web file -> a zone added under the root -> two units added into it by the indoor New item ->
    ' an outdoor unit -> the checks pass and DEF output writes the units into INDOOR.CSV and OUTDOOR.CSV, the
    ' project name into SETTING.CSV.
    <Fact>
    Public Sub UnitsAddedIntoANewZoneReachTheDefOutput()
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        MidarelSFCTests.WithProgram(
            Sub(program As WebDriver)
                Try
                    program.Choice = Midarel.SystemTypes.Web
                    program.Start()
                    program.CreateNew()
                    Assert.Equal("1,2", program.AddUnitsAndOutput(folder))
                Finally
                    program.Quit()
                End Try
            End Sub)
        ' INDOOR.CSV: serial No. (numbered by copy and delete, not by New), unit name, model name.
        Assert.Equal({"Room0,Cassette 2.8kW", "Room1,Cassette 2.8kW"}, File.ReadAllLines(Path.Combine(folder, "INDOOR.CSV")).Select(Function(line) line.Substring(line.IndexOf(","c) + 1)))
        Assert.Equal({"ProjectName,Tower", "Level1,"}, File.ReadAllLines(Path.Combine(folder, "SETTING.CSV")))
        Assert.Equal("Out0,Outdoor 10HP", File.ReadAllLines(Path.Combine(folder, "OUTDOOR.CSV"))(0))
    End Sub

End Class
