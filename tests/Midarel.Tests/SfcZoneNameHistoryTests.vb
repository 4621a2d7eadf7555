Imports System.IO
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.Entity
Imports Xunit

''' <summary>
''' MidarelSFC's zone names in the settings editor and the history delete of its main window, worked through
''' the program's own menu items in an application domain set up as the installed program.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcZoneNameHistoryTests

    Public Class Driver
        Inherits MidarelSFCTests.Driver

        Private WithEvents _answer As New Timer With {.Interval = 50}

        ''' <summary>Message boxes are answered with OK (an error box does not stop the test).</summary>
        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles _answer.Tick
            For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm").ToList()
                box.DialogResult = DialogResult.OK
            Next
        End Sub

        ''' <summary>Zone tab, floor names: 階層 > 新規作成, the name typed in, then 階層 > コピー; returns "names:numbers" of the settings' floor names.</summary>
        Public Function AddAndCopyFloorName(ByVal name As String) As String
            _answer.Start()
            Dim window = Editor()
            Part(Of TabControl)(window, "tabSetting").SelectedTab = Part(Of TabPage)(window, "ZoneTabPage")
            Part(Of ComboBox)(window, "cmbZoneName").SelectedIndex = Midarel.SFC.ZoneNameItems.Floor
            Part(Of ToolStripMenuItem)(window, "OperationZoneNameNewToolStripMenuItem").PerformClick()
            Dim sheet As Sheet = Part(Of Sheet)(window, "shtZoneNameSetting")
            sheet.ActivePosition = New Position(1, 0)
            sheet.EditState = True
            sheet.ActiveCell.Text = name
            sheet.EditState = False
            Part(Of ToolStripMenuItem)(window, "OperationZoneNameCopyToolStripMenuItem").PerformClick()
            Application.DoEvents()
            _answer.Stop()
            Dim floors = window.Settings.ZoneNameSetting.FloorNames
            Return String.Join(",", floors.Select(Function(zone) zone.Name)) & ":" & String.Join(",", floors.Select(Function(zone) zone.No))
        End Function

        ''' <summary>
        ''' Three files in the history, then Tool > 履歴削除 > 選択している履歴を削除 on the second row and > すべて削除;
        ''' returns the history's files and File > 最近使ったファイル after each, "files/menu items|...".
        ''' </summary>
        Public Function DeleteHistory() As String
            _main.Parameter.ProjectEntity.HistoryCollection.Clear()
            For Each name As String In {"a.mrs", "b.mrs", "c.mrs"}
                _main.Parameter.ProjectEntity.HistoryCollection.Add(New HistoryEntity With {.FilePath = Path.Combine(Path.GetTempPath(), name), .SystemType = Midarel.SystemTypes.MultiRemote, .ServerType = Midarel.ServerTypes.Undefined, .SystemModelNo = 1})
            Next
            _main.Hide()
            _main.Show()
            Part(Of Sheet)(_main, "HistorySheet").ActivePosition = New Position(0, 1)
            Dim states As New List(Of String)
            _answer.Start()
            For Each item As String In {"ToolHistoryDeleteSelectToolStripMenuItem", "ToolHistoryDeleteAllToolStripMenuItem"}
                Part(Of ToolStripMenuItem)(_main, item).PerformClick()
                Application.DoEvents()
                Dim recent As ToolStripMenuItem = Part(Of ToolStripMenuItem)(_main, "FileRecentUseToolStripMenuItem")
                states.Add(String.Join(",", _main.Parameter.ProjectEntity.HistoryCollection.Select(Function(entry) entry.FileName)) & "/" &
                           String.Join(",", recent.DropDownItems.Cast(Of ToolStripItem)().Select(Function(entry) entry.Text)))
            Next
            _answer.Stop()
            Return String.Join("|", states)
        End Function

    End Class

    ' Zone tab: a floor name added and copied (the combo's list and the names' byte limit come from the data files) reaches the saved file.
    <Fact>
    Public Sub ZoneNameAddedAndCopiedInTheEditorReachesTheSavedFile()
        Dim file As String = Path.Combine(Path.GetTempPath(), "SfcZoneNameHistoryTests.mrs")
        MidarelSFCTests.WithProgram(Of Driver)(
            Sub(program)
                Try
                    program.Start()
                    program.CreateNew()
                    Assert.Equal("3F,3F1:1,2", program.AddAndCopyFloorName("3F"))
                    program.SaveAndClose(file)
                Finally
                    program.Quit()
                End Try
            End Sub)
        Assert.Contains("<Name>3F</Name>", System.IO.File.ReadAllText(file))
        System.IO.File.Delete(file)
    End Sub

    ' Tool > 履歴削除: the selected row, then all rows leave the project's history and File > 最近使ったファイル.
    <Fact>
    Public Sub HistoryDeleteRemovesTheSelectedRowThenAll()
        MidarelSFCTests.WithProgram(Of Driver)(
            Sub(program)
                Try
                    program.Start()
                    Assert.Equal("a.mrs,c.mrs/&1 a.mrs,&2 c.mrs|/", program.DeleteHistory())
                Finally
                    program.Quit()
                End Try
            End Sub)
    End Sub

End Class
