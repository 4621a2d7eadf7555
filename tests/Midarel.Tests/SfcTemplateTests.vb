Imports System.IO
Imports System.Reflection
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Xunit

''' <summary>
''' MidarelSFC's Tool > テンプレート出力 and Tool > インポート, clicked in the main window of the
''' program's own domain, the file dialogs answered with a file and the message boxes with OK.
''' </summary>
<Collection("controller stand-in")>
Public Class SfcTemplateTests

    Public Class TemplateDriver
        Inherits SfcBacnetChillerWifiTests.Driver

        Private WithEvents _answer As New Timer With {.Interval = 50}
        Private _file As String
        Private ReadOnly _messages As New List(Of String)

        ''' <summary>A file dialog gets the file typed in and its Open/Save button; a message box is noted and answered OK.</summary>
        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles _answer.Tick
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
            For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                If form.GetType().Name = "MessageBoxForm" Then
                    _messages.Add(CStr(form.GetType().GetField("msgbox_text", flags).GetValue(form)))
                    form.DialogResult = DialogResult.OK
                ElseIf form.GetType().Name = "DialogForm" Then
                    Dim dialog As Object = form.GetType().GetField("owner", flags).GetValue(form)
                    CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = _file
                    CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                End If
            Next
        End Sub

        ''' <summary>Clicks the Tool menu item, its file dialog answered with file; returns the messages shown.</summary>
        Public Function Click(ByVal item As String, ByVal file As String) As String
            _file = file
            _messages.Clear()
            _answer.Start()
            Part(Of ToolStripMenuItem)(_main, item).PerformClick()
            Application.DoEvents()
            _answer.Stop()
            Return String.Join("|", _messages)
        End Function

        ''' <summary>"unit name/model/unit number/interface" of each indoor unit of the editor the import opened.</summary>
        Public Function EditorIndoorUnits() As String
            Dim settings As Midarel.Entity.Settings = Editor().Settings
            Return String.Join(",", settings.ZoneSetting.GetIndoorList().Select(Function(unit) String.Join("/", unit.UnitName, unit.ModelName, unit.ModelNo, unit.InterfaceNo)))
        End Function

        Public Function EditorIsOpen() As Boolean
            Return Application.OpenForms.OfType(Of Midarel.SFC.SystemConfigurationWindow)().Any()
        End Function

        ''' <summary>The system's Excel manager exports its template to file in the background; returns the end it reports.</summary>
        Public Function ExportInBackground(ByVal system As Midarel.SystemTypes, ByVal file As String) As String
            Dim model = New Midarel.SFC.Manager.SystemModelDefaultManager().GetSystemModelDefault(system, 1, True)
            Dim manager = New Midarel.SFC.Manager.ExcelManagerFactory().GetExcelManager(_main.MessageManager, model, _main.Parameter)
            Dim ended As New Threading.ManualResetEvent(False)
            Dim result As String = "no end"
            AddHandler manager.ProcessStateChanged, Sub(sender, e)
                                                        result = If(e.State = PSC.Framework.UI.Forms.Control.ProcessState.Completed, "done", "failed " & e.Exception.GetType().Name)
                                                        ended.Set()
                                                    End Sub
            manager.BeginExportTemplate(file)
            ended.WaitOne(30000)
            Return result
        End Function

        Public Function Message(ByVal id As Integer) As String
            Return _main.MessageManager.GetMessage(id)
        End Function

    End Class

    ''' <summary>Fills the body rows of the exported workbook by hand, each value under the label of its column, and the header cell under "IP address" when header is given.</summary>
    Private Shared Sub Fill(ByVal file As String, ByVal header As String, ParamArray rows As Dictionary(Of String, Object)())
        Dim book As HSSFWorkbook
        Using stream As New FileStream(file, FileMode.Open)
            book = New HSSFWorkbook(stream)
        End Using
        Dim sheet As ISheet = book.GetSheet("Address")
        Dim labels As IRow = sheet.GetRow(4)
        If header <> "" Then NPOI.SS.Util.CellUtil.GetCell(NPOI.SS.Util.CellUtil.GetRow(2, sheet), sheet.GetRow(1).Cells.First(Function(c) c.ToString() = "IP address").ColumnIndex).SetCellValue(header)
        For r As Integer = 0 To rows.Length - 1
            Dim row As IRow = sheet.CreateRow(5 + r)
            For Each label As ICell In labels.Cells
                Dim value As Object = Nothing
                If Not rows(r).TryGetValue(label.StringCellValue, value) Then Continue For
                If TypeOf value Is String Then row.CreateCell(label.ColumnIndex).SetCellValue(CStr(value))
                If TypeOf value Is Integer Then row.CreateCell(label.ColumnIndex).SetCellValue(CInt(value))
                If TypeOf value Is Boolean Then row.CreateCell(label.ColumnIndex).SetCellValue(CBool(value))
            Next
        Next
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
    End Sub

    Private Shared Function Unit(ByVal no As Integer, ByVal name As String, ByVal model As String) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"No", no}, {"Parent (TRUE/FALSE)", True}, {"Outdoor unit name", "System 1"}, {"Outdoor model", "Outdoor 8HP"},
            {"Indoor unit name", name}, {"Indoor model", model}, {"Interface No", 1}, {"Line address", 1}, {"Model No", no},
            {"Parent No", 0}, {"Central address", no}, {"Floor", "1F"}, {"Tenant", "Shop"}, {"Area", "East"}}
    End Function

    ''' <summary>Works the main window of the program's domain, started as Startup does, with a new workbook path.</summary>
    Private Shared Function WithMainWindow(ByVal use As Action(Of TemplateDriver, String)) As String
        Dim workbook As String = Path.Combine(Path.GetTempPath(), "sfc-template-" & Guid.NewGuid().ToString("N") & ".xls")
        MidarelSFCTests.WithProgram(
            Sub(program As TemplateDriver)
                Try
                    program.Start()
                    use(program, workbook)
                Finally
                    program.Quit()
                End Try
            End Sub)
        Return workbook
    End Function

    ' テンプレート出力 > a system -> two units filled in by hand -> インポート > the same system opens the
    ' editor with them on their interface, for each Excel manager; with the cells and rows its checker requires filled, DEF output
    ' writes them into the system's unit file (BACnet: interfaces the workbook's IP address, or the one typed in the server row).
    <Theory>
    <InlineData("TSC1", "", "INDOOR.DEF", ",Room A,Cassette 2.8kW,1,1,1|,Room B,Cassette 5.6kW,1,1,2")>
    <InlineData("TSC1TypeCt", "", "INDOOR.DEF", ",Room A,Cassette 2.8kW,1,1,1|,Room B,Cassette 5.6kW,1,1,2")>
    <InlineData("CM", "203.0.113.20", "INDOOR.DEF", ",Room A,Cassette 2.8kW,1,1,1|,Room B,Cassette 5.6kW,1,1,2")>
    <InlineData("Smart", "203.0.113.20", "INDOOR.DEF", ",Room A,Cassette 2.8kW,1,1,1|,Room B,Cassette 5.6kW,1,1,2")>
    <InlineData("BacIf", "203.0.113.7", "exchange_table.txt", "1" & vbTab & "Room A|2" & vbTab & "Room B")>
    <InlineData("BAC2", "", "exchange_table.txt", "1" & vbTab & "Room A" & vbTab & "1|2" & vbTab & "Room B" & vbTab & "2")>
    <InlineData("MultiRemote", "", "objectlist.ini", "1,0x2001,1,1|2,0x2002,1,1")>
    <InlineData("WifiControl", "", "indoor.def", "1,Room A|2,Room B")>
    Public Sub ExportFillImportThenDefOutputWritesTheRows(ByVal system As String, ByVal header As String, ByVal unitFile As String, ByVal units As String)
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        File.Delete(WithMainWindow(
            Sub(program, workbook)
                Assert.Equal(program.Message(3), program.Click("ToolTemplate" & system & "ToolStripMenuItem", workbook))
                Fill(workbook, header, Unit(1, "Room A", "Cassette 2.8kW"), Unit(2, "Room B", "Cassette 5.6kW"))
                Assert.Equal("", program.Click("ToolImport" & system & "ToolStripMenuItem", workbook))
                Assert.Equal("Room A/Cassette 2.8kW/1/1,Room B/Cassette 5.6kW/2/1", program.EditorIndoorUnits())
                program.Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.ProjectName, "Tower")
                If system.StartsWith("TSC") Then program.Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.AEMSProjectName, "Tower")
                If system = "MultiRemote" Then program.Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.LocalID, "T1")
                If system = "WifiControl" Then program.Type("shtSystem", 0, Midarel.SFC.SystemSettingRows.CodeFileAndTreeLanguage, "English")
                If unitFile <> "INDOOR.DEF" Then
                    If header = "" Then program.Type("shtServerSetting", 2, 1, "203.0.113.10")
                    program.Type("shtServerSetting", 3, 1, "255.255.255.0")
                End If
                Assert.Contains(unitFile, program.OutputDef(folder))
            End Sub))
        Dim written As String = File.ReadAllText(Path.Combine(folder, unitFile))
        If unitFile = "exchange_table.txt" Then Assert.StartsWith("address " & If(header = "", "203.0.113.10", header) & vbLf, File.ReadAllText(Path.Combine(folder, "interfaces")))
        Directory.Delete(folder, True)
        For Each line As String In units.Split("|"c)
            Assert.Contains(line, written)
        Next
    End Sub

    ' The export in the background tells its end: the workbook written, or the error of a folder that does not exist.
    <Fact>
    Public Sub BackgroundExportReportsItsEnd()
        Dim workbook As String = WithMainWindow(
            Sub(program, file)
                Assert.Equal("done", program.ExportInBackground(Midarel.SystemTypes.MultiRemote, file))
                Assert.Equal("failed DirectoryNotFoundException", program.ExportInBackground(Midarel.SystemTypes.MultiRemote, Path.Combine(file & ".missing", "address.xls")))
            End Sub)
        Assert.True(File.Exists(workbook))
        File.Delete(workbook)
    End Sub

    ' インポート of a workbook whose second unit has no parent number shows the message naming that
    ' column's label and the unit's sheet row.
    <Fact>
    Public Sub ImportNamesTheColumnAndRowOfAnEmptyCell()
        File.Delete(WithMainWindow(
            Sub(program, workbook)
                program.Click("ToolTemplateTSC1ToolStripMenuItem", workbook)
                Dim second As Dictionary(Of String, Object) = Unit(2, "Room B", "Cassette 5.6kW")
                second.Remove("Parent No")
                Fill(workbook, "", Unit(1, "Room A", "Cassette 2.8kW"), second)
                Assert.Equal(String.Format(program.Message(214), "Parent No", 7), program.Click("ToolImportTSC1ToolStripMenuItem", workbook))
            End Sub))
    End Sub

    ' インポート of a workbook of another system (a Compliant template through the Touch screen item)
    ' shows the import's message and opens no editor.
    <Fact>
    Public Sub ImportOfAnotherSystemsWorkbookIsRefused()
        File.Delete(WithMainWindow(
            Sub(program, workbook)
                program.Click("ToolTemplateCMToolStripMenuItem", workbook)
                Fill(workbook, "", Unit(1, "Room A", "Cassette 2.8kW"))
                Assert.Equal(program.Message(1801), program.Click("ToolImportTSC1TypeCtToolStripMenuItem", workbook))
                Assert.False(program.EditorIsOpen())
            End Sub))
    End Sub

    ' 周波数設定 > 60 Hz > Normal, then テンプレート出力 > model list: the workbook lists the outdoor and
    ' indoor models of that frequency and customer (Data/en/Model.xml).
    <Fact>
    Public Sub ModelListListsTheModelsOfTheChosenFrequency()
        Dim workbook As String = WithMainWindow(
            Sub(program, file)
                program.Click("ToolFrequency60HzNormalModelToolStripMenuItem", file)
                Assert.Equal(program.Message(3), program.Click("ToolTemplateModelListToolStripMenuItem", file))
            End Sub)
        Dim sheet As ISheet
        Using stream As New FileStream(workbook, FileMode.Open)
            sheet = New HSSFWorkbook(stream).GetSheet("model")
        End Using
        File.Delete(workbook)
        Dim column = Function(index As Integer) String.Join(",", Enumerable.Range(3, 3).Select(Function(row) If(sheet.GetRow(row)?.GetCell(index)?.StringCellValue, "")))
        Assert.Equal("Outdoor 8HP,,", column(1))
        Assert.Equal("Cassette 2.8kW,,", column(8))
    End Sub

End Class
