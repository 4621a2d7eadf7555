Imports System.IO
Imports System.Reflection
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC
Imports Xunit

''' <summary>
''' A new Touch screen file (issue 27) filled in the editor as a user does, its indoor units added with Operation > 室内機 >
''' 新規作成 on the root zone, then the editor's checks (CheckAndRenumber) and DEF output of its file manager.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcTouchScreenUnitTests

    Public Class Driver
        Inherits MidarelSFCTests.Driver

        Private WithEvents _answer As New Timer With {.Interval = 50, .Enabled = True}

        ''' <summary>Message boxes are answered with OK, the model dialogs with their first model (the indoor one: its first model type).</summary>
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

        Private Shared Sub Click(ByVal handler As String, ByVal e As EventArgs)
            Editor().GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Editor(), {Nothing, e})
            Application.DoEvents()
        End Sub

        ''' <summary>A click on the model name cell of the sheet's row (answered in the model dialog).</summary>
        Private Shared Sub ChooseModel(ByVal sheetName As String, ByVal column As Integer, ByVal row As Integer)
            Part(Of Sheet)(Editor(), sheetName).ActivePosition = New Position(column, row)
            Click(sheetName & "_CellClick", New ClickEventArgs(column, row))
        End Sub

        ''' <summary>Types the texts into the row's cells, given as column, text, column, text, ...</summary>
        Private Shared Sub Type(ByVal sheetName As String, ByVal row As Integer, ParamArray cells() As Object)
            Dim sheet As Sheet = Part(Of Sheet)(Editor(), sheetName)
            For i As Integer = 0 To cells.Length - 1 Step 2
                sheet.ActivePosition = New Position(CInt(cells(i)), row)
                sheet.EditState = True
                sheet.ActiveCell.Text = CStr(cells(i + 1))
                sheet.EditState = False
                Application.DoEvents()
            Next
        End Sub

        ''' <summary>
        ''' The rows the checks require: the system rows shown, the touch screen server row with one TCS net, a floor, tenant
        ''' (with its monthly report tenant) and area name; two indoor units and an outdoor unit, each with its model from the
        ''' model dialog (the outdoor combination pasted). Returns the checks' message, or "" after DEF output into folder.
        ''' </summary>
        Public Function FillAndOutput(ByVal folder As String) As String
            Dim window = Editor()
            Dim system As Sheet = Part(Of Sheet)(window, "shtSystem")
            Type("shtSystem", SystemSettingRows.ProjectName, 0, "Tower")
            Type("shtSystem", SystemSettingRows.MaximumIndoor, 0, "2")
            For Each row As Integer In Enumerable.Range(0, system.MaxRows).Where(Function(r) Not system.Rows(r).Hidden AndAlso system(0, r).Text = "").ToList()
                Type("shtSystem", row, 0, "1")
            Next
            Type("shtServerSetting", 9, 2, "192.168.10.20", 3, "255.255.255.0", 4, "192.168.10.1", 5, "1")
            Part(Of TabControl)(window, "tabSetting").SelectedTab = Part(Of TabPage)(window, "ZoneTabPage")
            For Each zone As ZoneNameItems In {ZoneNameItems.MonthlyReportTenant, ZoneNameItems.Floor, ZoneNameItems.Tenant, ZoneNameItems.Area}
                Part(Of ComboBox)(window, "cmbZoneName").SelectedIndex = zone
                Part(Of ToolStripMenuItem)(window, "OperationZoneNameNewToolStripMenuItem").PerformClick()
                Type("shtZoneNameSetting", 0, 1, zone.ToString())
                If zone = ZoneNameItems.Tenant Then Type("shtZoneNameSetting", 0, 3, "MonthlyReportTenant")
            Next
            Dim tree As TreeView = Part(Of TreeView)(window, "ZoneTreeView")
            tree.SelectedNode = tree.Nodes(0)
            For row As Integer = 0 To 1
                Part(Of ToolStripMenuItem)(window, "OperationIndoorNewToolStripMenuItem").PerformClick()
                Type("shtIndoor", row, IndoorSettingColumns.LineAddress, row + 1, IndoorSettingColumns.ModelNo, 1, IndoorSettingColumns.UnitName, "Room" & row,
                     IndoorSettingColumns.Floor, "Floor", IndoorSettingColumns.Tenant, "Tenant", IndoorSettingColumns.Area, "Area", IndoorSettingColumns.FileWrite, "Enabled")
                ChooseModel("shtIndoor", IndoorSettingColumns.ModelName, row)
            Next
            Click("tsbOutdoorNew_Click", EventArgs.Empty)
            Type("shtOutdoor", 0, OutdoorSettingColumns.LineAddress, 1, OutdoorSettingColumns.UnitName, "Out0", OutdoorSettingColumns.FileWrite, "Enabled")
            ChooseModel("shtOutdoor", OutdoorSettingColumns.ModelName, 0)
            Dim outdoor As Sheet = Part(Of Sheet)(window, "shtOutdoor")
            Clipboard.SetText(outdoor(OutdoorSettingColumns.ModelName, 0).Text)
            outdoor.ActivePosition = New Position(OutdoorSettingColumns.CombinationModel, 0)
            Click("shtOutdoor_KeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
            Try
                window.GetType().GetMethod("CheckAndRenumber", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, Nothing)
            Catch ex As TargetInvocationException
                Return ex.InnerException.Message
            End Try
            Call New Midarel.SFC.Manager.FileManagerFactory().GetFileManager(window.SystemDefault, window.Settings, window.Parameter.EquipmentEntity).OutputFiles(folder)
            Return ""
        End Function

    End Class

    ' New file -> the rows the checks require typed in, indoor units added on the root zone -> the checks pass and DEF
    ' output writes the typed values and units into the setting, indoor and outdoor files.
    <Theory>
    <InlineData(Midarel.SystemTypes.MultiLocal)>
    <InlineData(Midarel.SystemTypes.DualLocal)>
    Public Sub DefOutputHoldsTheUnitsAddedInTheEditor(ByVal type As Midarel.SystemTypes)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        MidarelSFCTests.WithProgram(
            Sub(program As Driver)
                Try
                    program.Choice = type
                    program.Start()
                    program.CreateNew()
                    Assert.Equal("", program.FillAndOutput(folder))
                Finally
                    program.Quit()
                End Try
            End Sub)
        Assert.Contains("ProjectName=Tower" & vbCrLf & "Address=192.168.10.20", File.ReadAllText(Path.Combine(folder, "SETTING.DEF")))
        Assert.StartsWith("1,Room0,Cassette 2.8kW" & vbCrLf & "2,Room1,Cassette 2.8kW" & vbCrLf, File.ReadAllText(Path.Combine(folder, "INDOOR.DEF")))
        Assert.StartsWith("Out0,Outdoor 10HP" & vbCrLf, File.ReadAllText(Path.Combine(folder, "OUTDOOR.DEF")))
        Directory.Delete(folder, True)
    End Sub

End Class
