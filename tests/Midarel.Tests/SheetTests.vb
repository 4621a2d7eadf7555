' The settings editor's control link sheet (SystemConfigurationWindow > controller communication >
' link): MidarelSFC's Sheets/ControlLinkSheets on a SettingSheet with the layout the window's designer reads
' from its .resx, its changes handed to the wrapper as the window's handlers do (SystemConfigurationWindow.ZoneEvents.vb).
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports Xunit

Public Class SheetTests

    ''' <summary>A sheet with the layout of the window's sheet named (its .resx data).</summary>
    Private Shared Function NewSheet(ByVal name As String) As SettingSheet
        Dim resources As New ComponentResourceManager(GetType(Midarel.SFC.SystemConfigurationWindow))
        Dim sheet As New SettingSheet()
        CType(sheet, ISupportInitialize).BeginInit()
        sheet.Data = CType(resources.GetObject(name & ".Data"), SheetData)
        sheet.Dock = DockStyle.Fill
        sheet.Reentrant = True
        sheet.SortKey = -1
        CType(sheet, ISupportInitialize).EndInit()
        Return sheet
    End Function

    ''' <summary>Links in the settings, the sheet filled by the wrapper on a shown form, and the window's handlers.</summary>
    Private Shared Sub WithLinkSheet(ByVal ports As Integer(), ByVal check As Action(Of SettingSheet, Settings))
        Dim settings As New Settings(SystemTypes.RemoteControllerCascadeMaster) With {.ServerType = ServerTypes.Modbus}
        For i As Integer = 0 To ports.Length - 1
            settings.ControlCommunicationSetting.Links.Add(New ControlLinkEntity With {
                .No = i + 1, .ServerNo = i + 1, .SignalNo = i + 1, .IPAddress = "192.168.0.10", .PortNo = ports(i)})
        Next

        Using form As New Form()
            Dim sheet As SettingSheet = NewSheet("ControlLinkSheet")
            form.Controls.Add(sheet)
            form.Show()

            AddHandler sheet.ValueChanging, Sub(s, e)
                                                If sheet.Reentrant Then Call New ControlLinkSheets(sheet, settings).CheckChangingValue(e)
                                            End Sub
            AddHandler sheet.ValueChanged, Sub(s, e)
                                               If sheet.Reentrant Then Call New ControlLinkSheets(sheet, settings).GetChangedValue(e.Position)
                                           End Sub
            Call New ControlLinkSheets(sheet, settings).SetValue()
            Application.DoEvents()
            check(sheet, settings)
        End Using
    End Sub

    ''' <summary>Opens the cell's editor as a user does; False when the cell refuses it.</summary>
    Private Shared Function Edit(ByVal sheet As SettingSheet, ByVal column As Integer, ByVal row As Integer) As Boolean
        sheet.ActivePosition = New Position(column, row)
        sheet.EditState = True
        Return sheet.EditState
    End Function

    ''' <summary>Types (or picks, in a combo) the text and leaves the cell.</summary>
    Private Shared Sub Type(ByVal sheet As SettingSheet, ByVal column As Integer, ByVal row As Integer, ByVal text As String)
        Assert.True(Edit(sheet, column, row))
        sheet.ActiveCell.Text = text
        sheet.EditState = False
        Application.DoEvents()
    End Sub

    ''' <summary>The items of the drop-down the open combo cell shows.</summary>
    Private Shared Function Offered(ByVal sheet As SettingSheet, ByVal column As Integer, ByVal row As Integer) As String()
        Assert.True(Edit(sheet, column, row))
        Dim box As ComboBox = sheet.Controls(0).Controls.OfType(Of ComboBox)().Single(Function(c) c.Visible)
        Dim items As String() = box.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
        sheet.EditState = False
        Return items
    End Function

    Private Shared Function Link(ByVal settings As Settings, ByVal no As Integer) As ControlLinkEntity
        Return settings.ControlCommunicationSetting.Links.Single(Function(x) x.No = no)
    End Function

    ' The port is taken while the value changes (CheckChangingValue), the signal name after it
    ' changed (GetChangedValue).
    <Fact>
    Public Sub TypedPortAndSignalNameReachTheLink()
        WithLinkSheet({502, 502},
            Sub(sheet, settings)
                Type(sheet, 5, 0, "47808")
                Type(sheet, 6, 1, "Fire pump")

                Assert.Equal(47808, Link(settings, 1).PortNo)
                Assert.Equal("Fire pump", Link(settings, 2).SignalName)
                Assert.Equal(502, Link(settings, 2).PortNo)
            End Sub)
    End Sub

    ' The function chosen in its combo decides the object types offered and which cells stay
    ' open: Demand locks object type (reset to cooling/heating) and general signal; General
    ' opens both and drops Multi-state from the object types.
    <Fact>
    Public Sub FunctionChoiceNarrowsObjectTypesAndLocksCells()
        WithLinkSheet({502, 502},
            Sub(sheet, settings)
                Assert.Equal({"Fault signal output", "Digital input", "Demand", "Fire alarm", "None", "Private power generation",
                              "Power outage", "Security", "General", "Electric lock"}, Offered(sheet, 7, 0))

                Type(sheet, 7, 0, "Demand")
                Assert.Equal(IOFunctions.Demand, Link(settings, 1).IOFunction)
                Assert.Equal("Cooling/heating", sheet(8, 0).Text)
                Assert.False(Edit(sheet, 8, 0))
                Assert.False(Edit(sheet, 11, 0))

                Type(sheet, 7, 1, "General")
                Assert.Equal({"AI", "AO", "Cooling/heating", "Binary input", "Binary value"}, Offered(sheet, 8, 1))
                Type(sheet, 8, 1, "AO")
                Type(sheet, 11, 1, "Contact A (NO)")
                Assert.Equal(ControlObjectTypes.AO, Link(settings, 2).ObjectType)
                Assert.Equal(SignalLogics.ContactA, Link(settings, 2).GeneralSignal)
            End Sub)
    End Sub

    ' A click on the port header sorts by the port as a number (80 before 443), again by the
    ' same header descending; equal ports keep the order of their No in the same direction.
    <Fact>
    Public Sub PortHeaderSortsLinksByPortNumber()
        WithLinkSheet({8080, 443, 80, 443},
            Sub(sheet, settings)
                Dim order As Func(Of Integer()) = Function() Enumerable.Range(0, sheet.MaxRows).Select(Function(r) CType(sheet.Rows(r).Tag, ControlLinkEntity).No).ToArray()

                Call New ControlLinkSheets(sheet, settings).Sort(5)
                Assert.Equal({3, 2, 4, 1}, order())
                Assert.Equal({"80", "443", "443", "8080"}, Enumerable.Range(0, 4).Select(Function(r) sheet(5, r).Text).ToArray())

                Call New ControlLinkSheets(sheet, settings).Sort(5)
                Assert.Equal({1, 4, 2, 3}, order())
            End Sub)
    End Sub

    ' Web: the digital I/O sheet of a server shows the signal logic column and hides the general signal, which BACnet alone has.
    <Fact>
    Public Sub WebDigitalIOShowsSignalLogicButNotGeneralSignal()
        Dim settings As New Settings(SystemTypes.Web)
        settings.ServerSettings.Add(New ServerSetting(0, SystemTypes.Web) With {.DigitalIOCount = 1})
        Using form As New Form()
            Dim sheet As SettingSheet = NewSheet("shtInterfaceSettingDio")
            form.Controls.Add(sheet)
            form.Show()
            Call New DigitalIOSheets(sheet, settings).ChangeInterfaceHidden(0)
            Assert.False(sheet.Columns(Midarel.SFC.InterfaceDigitalIOColumns.SignalLogical).Hidden)
            Assert.True(sheet.Columns(Midarel.SFC.InterfaceDigitalIOColumns.GeneralSignal).Hidden)
        End Using
    End Sub

    ' Web: an input that a unit uses as its fire alarm or power meter (by the Web channel number) counts as used, so
    ' that a change of its function asks first (message 201) instead of dropping the unit's link.
    <Fact>
    Public Sub WebChannelsThatAUnitUsesCountAsUsed()
        Dim settings As New Settings(SystemTypes.Web)
        settings.ServerSettings.Add(New ServerSetting(0, SystemTypes.Web) With {.DigitalIOCount = 1, .PulseCount = 1})
        Dim zone As New ZoneComposite("1F")
        settings.ZoneSetting.Add(zone)
        zone.Add(New IndoorSetting With {.FireAlarmChannel = 2, .PowerMeterChannel = 3})
        Using form As New Form()
            Dim dio As SettingSheet = NewSheet("shtInterfaceSettingDio")
            Dim pulse As SettingSheet = NewSheet("shtInterfaceSettingPulse")
            form.Controls.AddRange({dio, pulse})
            form.Show()
            Call New DigitalIOSheets(dio, settings).SetValue(0)
            Call New PulseSheets(pulse, settings).SetValue(0)
            Dim row = Function(sheet As SettingSheet, channel As Channel) Enumerable.Range(0, sheet.MaxRows).First(Function(r) sheet.Rows(r).Tag Is channel)
            Assert.True(New DigitalIOSheets(dio, settings).CheckUsedIoFunction(row(dio, settings.ServerSettings(0).DigitalIOInterface(0).Channels(1)), IOFunctions.FireAlarm))
            Assert.True(New PulseSheets(pulse, settings).CheckUsedIoFunction(row(pulse, settings.ServerSettings(0).PulseInterface(0).Channels(2)), IOFunctions.IndoorPowerMeter))
        End Using
    End Sub

End Class
