Imports System.IO
Imports Xunit
Imports Midarel.Entity
Imports Midarel.Manager

''' <summary>
''' The settings model behind MidarelSFC's new / open / save jobs, and the template files its
''' file managers write from.
''' </summary>
Public Class SettingsModelTests

    ' New path of the main window (New Settings(type), then server, model, frequency, customer and
    ' country, then SettingUtility.InitializeSystemSetting), edited with a zone, two indoor units
    ' and their outdoor unit, saved and opened again by the tool's SettingManager.
    <Fact>
    Public Sub NewSettingsSurviveSaveAndOpenWithZonesAndUnits()
        ' The test never sets the temperature unit, display language, MakeVersion option or
        ' levels, so the values asserted for them below come from construction and
        ' InitializeSystemSetting with these fields.
        Dim settings As New Settings(SystemTypes.TypeANU)
        settings.ServerType = ServerTypes.Compliant_WEB
        settings.SystemModelNo = 3
        settings.Frequency = 60
        settings.Customer = "Normal"
        settings.CountryType = CountryTypes.USA
        Midarel.SFC.Utility.SettingUtility.InitializeSystemSetting(settings)

        Dim floor As New ZoneComposite("1F")
        settings.ZoneSetting.Add(floor)
        ' Room A is the parent with ModelID 1, and Room B points at it through ParentID 1. Both
        ' share Server 1, InterfaceNo 2 and LineAddress 5 with outdoor unit 1.
        floor.Add(New IndoorSetting With {.ModelID = 1, .UnitName = "Room A", .IsMulti = True, .IsParent = True, .Server = 1, .InterfaceNo = 2, .LineAddress = 5})
        floor.Add(New IndoorSetting With {.ModelID = 2, .ParentID = 1, .UnitName = "Room B", .IsMulti = True, .Server = 1, .InterfaceNo = 2, .LineAddress = 5})
        settings.OutdoorSettings.Add(New OutdoorSetting With {.No = 1, .UnitName = "OU1", .Server = 1, .InterfaceNo = 2, .LineAddress = 5})
        ' One server is added, so exactly one comes back, holding TcsNetInterfaceCount interfaces.
        settings.ServerSettings.Add(New ServerSetting(0, settings.SystemType))

        ' A GUID keeps the file name unique, and Finally removes the file whether or not the
        ' asserts pass.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N") & ".xml")
        Try
            Dim manager As New Midarel.SFC.Manager.SettingManager
            manager.Write(path, settings)
            Dim read As Settings = manager.Read(path)

            Assert.NotNull(read)
            Assert.False(String.IsNullOrEmpty(read.ProductName))
            Assert.Equal(SystemTypes.TypeANU, read.SystemType)
            Assert.Equal(ServerTypes.Compliant_WEB, read.ServerType)
            Assert.Equal(60, read.Frequency)
            Assert.Equal(TemperatureUnits.Fahrenheit, read.SystemSetting.TemperatureUnit)
            Assert.Equal("en-US", read.SystemSetting.DisplayLanguage)
            Assert.NotNull(read.Options.GetKeyValueEntity("MakeVersion"))
            Assert.Equal(5, read.LevelSetting.Levels.Length)
            Assert.Single(read.ServerSettings)
            Assert.Equal(ServerSetting.TcsNetInterfaceCount, read.ServerSettings(0).TcsNetInterface.Length)

            Dim zones As List(Of ZoneComposite) = read.ZoneSetting.GetZoneList()
            ' Two zones come back with the added '1F' second, so the list holds one zone ahead of
            ' it.
            Assert.Equal(2, zones.Count)
            Assert.Equal("1F", zones(1).Name)
            Dim indoors As List(Of IndoorSetting) = read.ZoneSetting.GetIndoorList()
            Assert.Equal({"Room A", "Room B"}, indoors.ConvertAll(Function(x) x.UnitName).ToArray())
            ' Same checks identity: the zone found for Room B must be the very object in the read
            ' list, not an equal copy.
            Assert.Same(zones(1), read.ZoneSetting.GetZone(indoors(1)))
            ' Room B's family group counts 2: itself and its parent, Room A.
            Assert.Equal(2, read.ZoneSetting.GetFamilyGroupAll(indoors(1)).Count)

            Dim outdoor As OutdoorSetting = read.OutdoorSettings.GetOutdoorSetting(1)
            Assert.Equal("OU1", outdoor.UnitName)
            ' With False as the second argument, both rooms still count as connected to OU1.
            Assert.Equal(2, read.ZoneSetting.GetConnectedIndoorList(outdoor, False).Count)
            Assert.Same(outdoor, read.OutdoorSettings.GetConnectedOutdoorSetting(indoors(0)))
            ' With outdoor unit 1 taken, the next free number is 2.
            Assert.Equal(2, read.OutdoorSettings.GetNewUnitNo())
        Finally
            File.Delete(path)
        End Try
    End Sub

    ' The zone name checker of the settings editor stops at a floor name left empty: it selects the
    ' floor list in the combo box and names the cell and the text of message 214.
    <Fact>
    Public Sub ZoneNameCheckerRejectsAnEmptyFloorName()
        ' Message 214's text comes from this temporary resource file, so the expected message is
        ' known exactly.
        Dim messages As String = IO.Path.Combine(IO.Path.GetTempPath(), "messages-" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(messages, "<Messages><Message id=""214"">{0} of line {1} is not set.</Message></Messages>")
        Dim settings As New Settings(SystemTypes.WifiControl)
        ' Floor 1's name is empty and floor 2's is set, so the check stops at row 0.
        settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(1) With {.Name = String.Empty})
        settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(2) With {.Name = "2F"})
        Try
            Using sheet As New Midarel.SFC.UI.Forms.Control.SettingSheet, zoneNames As New System.Windows.Forms.ComboBox
                ' Four columns make ColumnHeaders(1) exist, and its caption 'Name' becomes {0} in
                ' message 214.
                sheet.MaxColumns = 4
                sheet.ColumnHeaders(1).Caption = "Name"
                sheet.MessageManager.Resource = messages
                zoneNames.Items.AddRange(New Object() {"Floor", "Monthly report tenant", "Tenant", "Area"})
                ' The combo box starts on 'Tenant' so that the move back to 'Floor', index 0,
                ' shows.
                zoneNames.SelectedIndex = 2

                Dim checker As New Midarel.SFC.Checker.ZoneNameChecker(sheet, settings, zoneNames)
                Dim ex As Midarel.SFC.Sheets.InadequateInputException =
                    Assert.Throws(Of Midarel.SFC.Sheets.InadequateInputException)(Sub() checker.InputCheck())

                Assert.Equal("Name of line 1 is not set.", ex.Message)
                Assert.Equal(1, ex.Column)
                Assert.Equal(0, ex.Row)
                Assert.Same(sheet, ex.Sheets)
                Assert.Equal(0, zoneNames.SelectedIndex)
            End Using
        Finally
            File.Delete(messages)
        End Try
    End Sub

    ' DEF output of the settings editor for a touch-screen system: the model's template file,
    ' loaded by TemplateManager inside FileManagerFactory, gives TouchScreenFileManager the
    ' SETTING.DEF template (shift_jis) whose body lines take the building name, the controller
    ' number and the floor names from the settings.
    <Fact>
    Public Sub TemplateFileDrivesTheDefFileWrittenFromTheSettings()
        ' The folder holds both the template file and the DEF output, and Finally deletes it.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "def-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim templatePath As String = IO.Path.Combine(folder, "template.xml")
        ' &#13;&#10; puts a CR LF into the version value. The Line items are listed as columns 2,
        ' 0 and 1, but they fill {2}, {0} and {1} by their Column.
        File.WriteAllText(templatePath,
            "<TemplateCollection>" &
            "<TemplateEntity Name=""Setting""><FileName>SETTING.DEF</FileName><SourceType>setting</SourceType><EncodingName>shift_jis</EncodingName>" &
            "<Items><FormatEntity Area=""Version"" Column=""-1""><Value>;V1&#13;&#10;</Value></FormatEntity>" &
            "<FormatEntity Area=""Body"" Column=""-1""><Value>[BUILDING]\t{0}\t[CONTROLLER]\t{1}\t[FLOOR]\t{2}</Value></FormatEntity>" &
            "<FormatEntity Area=""Line"" Column=""2"" Type=""String""><Value>floorname</Value><SubValue><string>1</string></SubValue></FormatEntity>" &
            "<FormatEntity Area=""Line"" Column=""0"" Type=""String""><Value>systemBuildingName</Value></FormatEntity>" &
            "<FormatEntity Area=""Line"" Column=""1"" Type=""Integer""><Value>controllerno</Value></FormatEntity>" &
            "<FormatEntity Area=""BottomLine"" Column=""-1""><Value>[END]</Value></FormatEntity></Items>" &
            "</TemplateEntity>" &
            "</TemplateCollection>")
        Try
            Dim settings As New Settings(SystemTypes.MultiLocal)
            settings.SystemSetting.BuildingName = "Tower"
            settings.SystemSetting.ControllerNo = 3
            settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(1) With {.Name = "1F"})
            settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(2) With {.Name = "屋上"})
            ' TemplateFilePath points the model at the file written above; that path is how the
            ' template reaches the manager.
            Dim model As New Midarel.SFC.Entity.CorrespondenceModel With {.SystemType = SystemTypes.MultiLocal}
            model.DefaultSetting.TemplateFilePath = templatePath
            Dim systemDefault As New Midarel.SFC.Entity.SystemModelDefault(model, New BmsEntity())

            Dim manager As Midarel.SFC.Manager.AbstractFileManager =
                New Midarel.SFC.Manager.FileManagerFactory().GetFileManager(systemDefault, settings, New EquipmentEntity())
            manager.OutputFiles(folder)

            ' The file is read back as shift_jis, the encoding the template names, so '屋上'
            ' compares equal only if it was written in that encoding.
            Dim written As String = File.ReadAllText(IO.Path.Combine(folder, "SETTING.DEF"), System.Text.Encoding.GetEncoding("shift_jis"))
            ' Each literal \t in the body became a CRLF. Each floor row reads number, name and 1,
            ' the 1 matching the SubValue, and '[END]' closes the file with no line break after
            ' it.
            Assert.Equal(";V1" & vbCrLf & "[BUILDING]" & vbCrLf & "Tower" & vbCrLf & "[CONTROLLER]" & vbCrLf & "3" & vbCrLf &
                         "[FLOOR]" & vbCrLf & "1,1F,1" & vbCrLf & "2,屋上,1" & vbCrLf & "[END]", written)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
