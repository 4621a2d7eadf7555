Imports Xunit
Imports Midarel.SFC.Utility
Imports Midarel.IT.Measurement

''' <summary>
''' GetGraphDisplayMinimum, GetGraphDisplayMaximum and RemainingWatch resolve through the imported
''' namespaces; the later tests name their types in full.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub TemperatureRangeFollowsUnitAndRefusesWbc()
        ' Celsius spans -10 to 40 and Fahrenheit 10 to 110. The two other units fail with
        ' different exception types: NotSupportedException and ArgumentException.
        Assert.Equal(-10, GetGraphDisplayMinimum(TemperatureUnits.Celsius))
        Assert.Equal(40, GetGraphDisplayMaximum(TemperatureUnits.Celsius))
        Assert.Equal(10, GetGraphDisplayMinimum(TemperatureUnits.Fahrenheit))
        Assert.Equal(110, GetGraphDisplayMaximum(TemperatureUnits.Fahrenheit))
        Assert.Throws(Of NotSupportedException)(Function() GetGraphDisplayMinimum(TemperatureUnits.ExcludingWbcCelsius))
        Assert.Throws(Of ArgumentException)(Function() GetGraphDisplayMaximum(TemperatureUnits.CelsiusKansaiElectronic))
    End Sub

    <Fact>
    Public Sub RemainingWatchEstimatesFromDoneShare()
        Dim watch As New RemainingWatch(1000)
        ' Before any progress is known, the estimate is -1 rather than zero.
        Assert.Equal(-1L, watch.EstimatedMilliseconds)
        watch.WholeValue = 100
        watch.Start()
        Threading.Thread.Sleep(200)
        ' Stop comes before Value is set, so the elapsed time stays fixed at the slept 200 ms or a
        ' little more.
        watch.[Stop]()
        watch.Value = 50
        ' Half done after about 200 ms leaves about as long again.
        Dim estimate = watch.EstimatedMilliseconds
        ' At a Value of 50 out of 100, the remaining half should take about the elapsed 200 ms.
        ' The upper bound is wide because Sleep can overrun.
        Assert.InRange(estimate, 150L, 400L)
    End Sub

    ' Web: the default names of the pulse and digital I/O channels carry their server's number, so that two servers' channels differ.
    <Fact>
    Public Sub WebChannelNamesCarryTheirServersNumber()
        Dim settings As New Midarel.Entity.Settings(Midarel.SystemTypes.Web)
        ' The servers get indexes 0 and 1, yet the expected names hold 1 and 2, so the number in a
        ' name is the index plus one.
        For i As Integer = 0 To 1
            settings.ServerSettings.Add(New Midarel.Entity.ServerSetting(i, Midarel.SystemTypes.Web) With {.PulseCount = 1})
        Next
        ' The first argument is Nothing: SetName is expected to work from the settings alone.
        Call New Midarel.SFC.Sheets.PulseSheets(Nothing, settings).SetName()
        Call New Midarel.SFC.Sheets.DigitalIOSheets(Nothing, settings).SetName()
        ' Pulse names come first, then digital I/O names, each in server order.
        Assert.Equal({"WHE-1-0_1", "WHE-2-0_1", "DIO-1-0_IN-1", "DIO-2-0_IN-1"},
                     settings.ServerSettings.Select(Function(s) s.PulseInterface(0).Channels(0).Name).Concat(settings.ServerSettings.Select(Function(s) s.DigitalIOInterface(0).Channels(0).Name)))
    End Sub

    ' The touch screen's apparatus file: the header id ends with the octets of the server written, the controller on a
    ' system other than the intelligent touch manager; a child unit's row starts with its parent's serial.
    <Fact>
    Public Sub ApparatusFileHoldsTheControllersAddressAndTheParentsSerials()
        Dim settings As New Midarel.Entity.Settings(Midarel.SystemTypes.MultiLocal)
        settings.ControllerSetting.IPAddress = "192.168.0.10"
        Dim zone As New Midarel.Entity.ZoneComposite("1F")
        settings.ZoneSetting.Add(zone)
        For i As Integer = 1 To 3
            ' Unit 3 has ParentID 1, which makes it a child of unit 1; units 1 and 2 have ParentID
            ' 0.
            zone.Add(New Midarel.Entity.IndoorSetting With {.ModelID = i, .ParentID = If(i = 3, 1, 0), .LocalSerialNo = i, .ModelType = CType(1, Midarel.ModelTypes), .CapacityNo = 1})
        Next
        Dim equipment As New Midarel.Entity.EquipmentEntity()
        equipment.Indoor.Add(New Midarel.Entity.IndoorModel With {.No = 1})
        equipment.Indoor(0).Capacity.Add(New Midarel.Entity.IndoorCapacity With {.No = 1, .ManagementNo = 1})
        equipment.ParameterTables.Add(New Midarel.Entity.ParameterTable With {.ManagementNo = 1})
        Dim template As New Midarel.Entity.TemplateEntity With {.FileName = "apparatus.txt", .SourceType = "apparatus"}
        ' The Body format at column -1 is the whole-line text '{0}', and the Line item at column 0
        ' fills it with 'header'.
        template.Items.Add(New Midarel.Entity.FormatEntity With {.Area = Midarel.FormatAreas.Body, .Column = "-1", .Value = "{0}"})
        template.Items.Add(New Midarel.Entity.FormatEntity With {.Area = Midarel.FormatAreas.Line, .Column = "0", .Value = "header"})
        Dim folder As String = MidarelITDeviceTests.NewFolder()
        Call New Midarel.SFC.Manager.TouchScreenFileManager(settings, equipment, New Midarel.Entity.TemplateCollection From {template}).OutputFiles(folder)
        Dim lines As String() = IO.File.ReadAllLines(IO.Path.Combine(folder, "apparatus.txt"))
        ' The address is written as two hex digits per octet: 192, 168, 0 and 10 give C0, A8, 00
        ' and 0A.
        Assert.EndsWith("01C0A8000A", lines(0))
        Assert.StartsWith("0x2001,0x2003,", lines(5))
        ' This runs only when the asserts pass, so a failing run leaves the folder behind.
        IO.Directory.Delete(folder, True)
    End Sub

    ' Tool > Upgrade's version check: segments compare as numbers, and segments without digits by their text.
    <Fact>
    Public Sub UpgradeVersionsCompareSegmentBySegment()
        Dim manager As New Midarel.IT.Manager.UpgradeManager()
        Dim compare = Function(source As String, destination As String) Math.Sign(manager.CompareTargetVersion("ROM", New Hashtable From {{"ROM", source}}, New Hashtable From {{"ROM", destination}}))
        ' Compared as numbers, 10 beats 9, whereas as text '1.10' would come first. 'beta' and
        ' 'rc' hold no digits and compare as text, b before r. The third pair sets a digitless
        ' segment against one that holds a digit and expects -1.
        Assert.Equal(1, compare("1.10", "1.9"))
        Assert.Equal(-1, compare("1.00.beta", "1.00.rc"))
        Assert.Equal(-1, compare("1.x", "1.0a"))
    End Sub

End Class
