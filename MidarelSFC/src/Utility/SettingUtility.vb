' Builds the defaults a new Settings object starts with, chosen by its system type, server type
' and country, and answers questions about an existing one. InitializeSystemSetting fills
' SystemSetting and, for BACnet systems, the control object and priority lists.
' InitializeServerSetting appends the ServerSettings rows and copies default addresses from the
' bms entity or system model defaults. For the TypeANU web server, InitializeSystemSetting also
' stores a version option under MakeVersionKey, and CheckTouchScreenNewVersion later tests only
' whether that option exists. System and server type are also packed into one integer as system ×
' 100 + server, and HasNoFunctionChannel walks the in-use interfaces through lazy private
' iterators.
Imports System.Globalization
Imports System.Reflection
Imports PSC.Framework.Util
Imports Midarel.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility

Namespace Utility
  ''' <summary>
  ''' Holds only Shared members; apart from the two constants, all state lives in the Settings
  ''' object passed to each method.
  ''' </summary>
  Public Class SettingUtility


#Region "Variables And Constants"

    ''' <summary>
    ''' バージョンKey
    ''' </summary>
    Private Const MakeVersionKey As String = "MakeVersion"

    ''' <summary>
    ''' コントローラinit時間（初期値）
    ''' </summary>
    Public Shared ReadOnly WebRebootDefaultTime As Date = Date.Parse("01:00", CultureInfo.InvariantCulture)

#End Region

#Region "System And Server Set And Get Methods"

    ''' <summary>
    ''' システムによって初期設定
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Public Shared Sub InitializeSystemSetting(settings As Settings)
      ' Each branch writes only the fields it names; every other field keeps the value the
      ' Settings object already had. Types with no branch, such as TypeIM_BACnet and
      ' ChillerRemote, fall into the empty Case Else and are left unchanged.
      Select Case settings.SystemType
        Case SystemTypes.TypeANT
          settings.SystemSetting.IndoorUnitCount = 1
          settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Supported
          settings.SystemSetting.DivideType = DivideTypes.ROW
          ' Japan gets the "ja" code files and every other country gets "en". The same rule is
          ' repeated in each Type* branch below.
          If settings.CountryType = CountryTypes.JAPAN Then
            settings.SystemSetting.CodeFileLanguage = "ja"
          Else
            settings.SystemSetting.CodeFileLanguage = "en"
          End If
        Case SystemTypes.TypeANU
          settings.SystemSetting.IndoorUnitCount = 1
          settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Supported
          settings.SystemSetting.DivideType = DivideTypes.ROW

          If settings.CountryType = CountryTypes.JAPAN Then
            settings.SystemSetting.CodeFileLanguage = "ja"
          Else
            settings.SystemSetting.CodeFileLanguage = "en"
          End If

          ' The date, temperature, language, reboot-time and version defaults are applied only for
          ' the Compliant_WEB server. Other TypeANU servers stop after the code file language.
          If settings.ServerType = ServerTypes.Compliant_WEB Then

            ' Japan keeps whatever date format and first day of week it already had; only other
            ' countries are switched to MMDDYY and Monday.
            If settings.CountryType <> CountryTypes.JAPAN Then
              settings.SystemSetting.DateTimeFormat = DateTimeFormats.MMDDYY
              settings.SystemSetting.FirstDayOfWeek = FirstDayOfWeeks.MONDAY
            End If

            If settings.CountryType = CountryTypes.USA Then
              settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
            Else
              settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
            End If
            ' The graph limits depend on TemperatureUnit, so they must be computed after the unit
            ' is chosen above. Moving these two lines earlier would size the graph for the old
            ' unit.
            settings.SystemSetting.TemperatureGraphDisplayMinimum = TemperatureUtility.GetGraphDisplayMinimum(settings.SystemSetting.TemperatureUnit)
            settings.SystemSetting.TemperatureGraphDisplayMaximum = TemperatureUtility.GetGraphDisplayMaximum(settings.SystemSetting.TemperatureUnit)

            If settings.CountryType = CountryTypes.JAPAN Then
              settings.SystemSetting.DisplayLanguage = "ja-JP"
            Else
              settings.SystemSetting.DisplayLanguage = "en-US"
            End If

            'コントローラinit時間
            settings.SystemSetting.WebRebootTime = WebRebootDefaultTime

            'バージョン
            Dim execAsm As Assembly
            ' If the entry assembly lookup gives Nothing, the executing assembly's version is used
            ' instead. This keeps the GetName call below from running on Nothing.
            execAsm = AppUtils.GetEntryAssembly
            If execAsm Is Nothing Then
              execAsm = AppUtils.GetExecutingAssembly
            End If
            ' The version string is stored as a key/value option. CheckTouchScreenNewVersion only
            ' tests that this key exists, so the value itself is never compared.
            settings.Options.Add(New KeyValueEntity(MakeVersionKey, execAsm.GetName().Version.ToString()))
          End If
        Case SystemTypes.TypeABM, SystemTypes.TypeABL
          settings.SystemSetting.IndoorUnitCount = 1
          settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Supported
          settings.SystemSetting.DivideType = DivideTypes.ROW

          If settings.CountryType = CountryTypes.JAPAN Then
            settings.SystemSetting.CodeFileLanguage = "ja"
          Else
            settings.SystemSetting.CodeFileLanguage = "en"
          End If

          ' For TypeABM and TypeABL, Celsius is set for every country, unlike TypeANU and TypeADH,
          ' which switch to Fahrenheit for the USA.
          settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
        Case SystemTypes.TypeADH
          settings.SystemSetting.IndoorUnitCount = 1
          settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Supported
          ' For TypeADH, MMDDYY, Monday and "en" are set regardless of country; only the
          ' temperature unit depends on it.
          settings.SystemSetting.DateTimeFormat = DateTimeFormats.MMDDYY
          settings.SystemSetting.FirstDayOfWeek = FirstDayOfWeeks.MONDAY
          settings.SystemSetting.DivideType = DivideTypes.ROW
          settings.SystemSetting.CodeFileLanguage = "en"
          If settings.CountryType = CountryTypes.USA Then
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
          Else
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
          End If
        Case SystemTypes.TypeAJDH

          settings.SystemSetting.IndoorUnitCount = 1
          settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Supported
          settings.SystemSetting.DivideType = DivideTypes.ROW

          If settings.CountryType = CountryTypes.JAPAN Then
            settings.SystemSetting.CodeFileLanguage = "ja"
          Else
            settings.SystemSetting.CodeFileLanguage = "en"
          End If

          settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius

          ' For TypeAJDH, only Taiwan gets MMDDYY and Monday; every other country, Japan included,
          ' keeps the existing date settings.
          If settings.CountryType = CountryTypes.TAIWAN Then
            settings.SystemSetting.DateTimeFormat = DateTimeFormats.MMDDYY
            settings.SystemSetting.FirstDayOfWeek = FirstDayOfWeeks.MONDAY
          End If

        Case SystemTypes.TypeBACnet, SystemTypes.BACnet
          settings.SystemSetting.IndoorUnitCount = 1
          ' One gateway: server 1, whose interfaces and exchange table the file manager writes.
          settings.SystemSetting.GatewayCount = 1
          ' The USA gets CelsiusKansaiElectronic and every other country gets Fahrenheit.
          ' InitializeControlModeEntity later picks its MIN/MAX pair from exactly these two
          ' values.
          If settings.CountryType = CountryTypes.USA Then
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.CelsiusKansaiElectronic
          Else
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
          End If

          ' The sheet helper is built with Nothing as its first argument and the settings being
          ' initialised as its second. Its BACnet defaults are applied before the object and
          ' priority lists below are built.
          Dim bacnetSheets As New BACnetSettingSheets(Nothing, settings)
          bacnetSheets.InitializeBACnetSetting()

          ' The first group of server types gets the full control object and priority lists. The
          ' two Compliant SELECT types only get the permission flags. Any other server type gets
          ' nothing beyond the sheet defaults.
          Select Case settings.ServerType
            Case ServerTypes.Compliant_BACnet_JAPAN, _
                   ServerTypes.Compliant_BACnet_GC, _
                   ServerTypes.Compliant_BACnet_USA, _
                   ServerTypes.Corresponding_BACnet_GC, _
                   ServerTypes.Corresponding_BACnet_SELECT, _
                   ServerTypes.BacNetInterWorksServer, ServerTypes.LocalServer, ServerTypes.BACnet ' BACnet's models: the objects and priorities its file manager writes
              Dim objCoolHeatStatus As ControlObjectEntity
              ' One entry is appended for every ControlObjects enum member, in enum order. A
              ' member added to the enum therefore gets an entry with the defaults below, with no
              ' change needed here. Its ObjectType is read from the member's value attribute.
              For Each objCoolHeat As ControlObjects In [Enum].GetValues(GetType(ControlObjects))
                objCoolHeatStatus = New ControlObjectEntity()
                objCoolHeatStatus.Objects = objCoolHeat
                objCoolHeatStatus.ObjectType = DirectCast(PSC.Framework.Attribute.ValueAttribute.GetValueAttribute(objCoolHeat), ControlObjectTypes)
                '新規設定した場合、初期値は全てvalue(true)で設定する
                objCoolHeatStatus.StatusFlags = New ControlObjectStatusEntity() With {.INALARM = True, .FAULT = True}
                ' Start values for every object: all status, event-state and event flags True,
                ' priority 7 and judge time 0. The Select below replaces Events, and sometimes the
                ' judge time, for particular objects.
                objCoolHeatStatus.EventState = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True, .FAULT = True}
                objCoolHeatStatus.Events = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True, .FAULT = True}
                objCoolHeatStatus.EventPriority = 7
                objCoolHeatStatus.EventJudgeTime = 0
                Select Case objCoolHeat
                  Case ControlObjects.EnergyControl, ControlObjects.CoolHeatModeSwitch, ControlObjects.CoolingControl, ControlObjects.HeatingControl, ControlObjects.RemoteControl, ControlObjects.CoolHeatCommon_HeatingControl
                    ' Example: CoolingControl ends with Events set to only NORMAL and OFFNORMAL
                    ' (FAULT not set) and EventJudgeTime 120. Other objects in this case keep the
                    ' defaults for everything else.
                    objCoolHeatStatus.Events = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True}
                    objCoolHeatStatus.EventJudgeTime = 120
                  Case ControlObjects.TemperatureRange, ControlObjects.HumidityRange, ControlObjects.CoolHeatCommon_SetpointAdjustment
                    objCoolHeatStatus.Events = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True}
                  Case ControlObjects.LeaveLatency, ControlObjects.ReturnLatency
                    ' LeaveLatency and ReturnLatency drop FAULT from Events only on
                    ' Corresponding_BACnet_GC. On every other server in the group they keep all
                    ' three event flags.
                    If settings.ServerType = ServerTypes.Corresponding_BACnet_GC Then
                      objCoolHeatStatus.Events = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True}
                    End If
                  Case ControlObjects.ElectricityPriceRange, ControlObjects.CalendarWarningRange
                    objCoolHeatStatus.Events = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True}
                    ' ElectricityPriceRange and CalendarWarningRange always drop FAULT from
                    ' Events, but only Corresponding_BACnet_SELECT raises their judge time from 0
                    ' to 120.
                    If settings.ServerType = ServerTypes.Corresponding_BACnet_SELECT Then
                      objCoolHeatStatus.EventJudgeTime = 120
                    End If
                  Case ControlObjects.HighLowLimitEnable
                    ' HighLowLimitEnable keeps all three event flags, enables both limits and is
                    ' the only object here with COV set to Disable.
                    objCoolHeatStatus.LimitEnable = New ControlObjectLimitEntity() With {.lowLimitEnable = True, .highLimitEnable = True}
                    objCoolHeatStatus.CovOnOff = Permissions.Disable
                  Case ControlObjects.TemperatureControlRange
                    objCoolHeatStatus.Events = New ControlObjectEventEntity() With {.NORMAL = True, .OFFNORMAL = True}
                    objCoolHeatStatus.LimitEnable = New ControlObjectLimitEntity() With {.lowLimitEnable = True, .highLimitEnable = True}
                  Case ControlObjects.HumidifierControlRange
                    objCoolHeatStatus.LimitEnable = New ControlObjectLimitEntity() With {.lowLimitEnable = True, .highLimitEnable = True}
                End Select
                settings.ControlCommunicationSetting.Objects.Add(objCoolHeatStatus)
              Next

              ' A priority is chosen for each ControlPriorityObjects member. A member not named
              ' below keeps priorityNo 0, the same value TemperatureController gets.
              For Each coolHeatObject As ControlPriorityObjects In [Enum].GetValues(GetType(ControlPriorityObjects))
                Dim priorityNo As Integer = 0
                Select Case coolHeatObject
                  Case ControlPriorityObjects.TemperatureController
                    priorityNo = 0
                  Case ControlPriorityObjects.ThermostatController
                    priorityNo = 8
                  Case ControlPriorityObjects.SchedulerController
                    priorityNo = 2
                  Case ControlPriorityObjects.RemoteController
                    priorityNo = 5
                  Case ControlPriorityObjects.ThermostatErrorStatus
                    priorityNo = 5
                  Case ControlPriorityObjects.CommandStatus
                    priorityNo = 8
                  Case ControlPriorityObjects.SchedulerApplyStatus
                    priorityNo = 8
                  Case ControlPriorityObjects.PeakcontrolForceContact
                    priorityNo = 7
                End Select
                settings.ControlCommunicationSetting.Priorites.Add(New ControlPriorityEntity() With {.Objects = coolHeatObject, .Priority = priorityNo})
              Next
              ' Within the first group, only these three server types enable schedule, calendar,
              ' trend log, accumulator and COV, and clear DefaultPresentValue. JAPAN,
              ' Corresponding SELECT, InterWorks, local and plain BACnet keep their existing
              ' values.
              If settings.ServerType = ServerTypes.Compliant_BACnet_GC OrElse _
                settings.ServerType = ServerTypes.Compliant_BACnet_USA OrElse _
                settings.ServerType = ServerTypes.Corresponding_BACnet_GC Then
                settings.SystemSetting.AllowedSchedule = Permissions.Enieble
                settings.SystemSetting.AllowedCalendar = Permissions.Enieble
                settings.SystemSetting.AllowedTrendLogReadRange = Permissions.Enieble
                settings.SystemSetting.AllowedAccumulator = Permissions.Enieble
                settings.SystemSetting.AllowedSubscribeCOV = Permissions.Enieble
                settings.SystemSetting.DefaultPresentValue = False
                ' Only Corresponding_BACnet_GC is forced into Maintenance start mode. The other
                ' two types assign the current value back to itself, so it stays unchanged.
                settings.SystemSetting.SwitchStartMode = If(settings.ServerType = ServerTypes.Corresponding_BACnet_GC, StartModeTypes.Maintenance, settings.SystemSetting.SwitchStartMode)
              End If
            ' These two SELECT types get the same five permissions but no control object or
            ' priority entries, and DefaultPresentValue is left untouched.
            Case ServerTypes.Compliant_BACnet_SELECT, _
              ServerTypes.Compliant_BACnet_SELECT_JAPAN
              settings.SystemSetting.AllowedSchedule = Permissions.Enieble
              settings.SystemSetting.AllowedCalendar = Permissions.Enieble
              settings.SystemSetting.AllowedTrendLogReadRange = Permissions.Enieble
              settings.SystemSetting.AllowedAccumulator = Permissions.Enieble
              settings.SystemSetting.AllowedSubscribeCOV = Permissions.Enieble
          End Select
        Case SystemTypes.TypeIM
          Dim modelMgr As New SystemModelDefaultManager()
          ' The local ID comes from the system model default for this type and model number.
          ' TypeIM does not set the indoor unit count, while TypeACPDOL below also sets it to 1.
          Dim model As SystemModelDefault = modelMgr.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
          settings.SystemSetting.LocalID = model.DefaultLocalID
        Case SystemTypes.TypeACPDOL
          settings.SystemSetting.IndoorUnitCount = 1
          Dim modelMgr As New SystemModelDefaultManager()
          Dim model As SystemModelDefault = modelMgr.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
          settings.SystemSetting.LocalID = model.DefaultLocalID
        Case SystemTypes.TypeSPP
          settings.SystemSetting.IndoorUnitCount = 1
          ' For TypeSPP, code files are always "en" regardless of country, and no display language
          ' is set.
          settings.SystemSetting.CodeFileLanguage = "en"
          '室外機台数の規格的に１固定で変更不可
        Case SystemTypes.MultiRemote
          ' One gateway: server 1, the server row the sheet shows and new units take.
          settings.SystemSetting.GatewayCount = 1
        Case SystemTypes.MultiLocal, SystemTypes.DualLocal, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, _
          SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt, SystemTypes.Web, SystemTypes.WifiControl
          ' The Type* rule: Japan gets Japanese code files, every other country English; the level
          ' names (DefineManager.SetDefine) are read by it, a CT touch screen's by the display language.
          settings.SystemSetting.CodeFileLanguage = If(settings.CountryType = CountryTypes.JAPAN, "ja", "en")
          ' DisplayLanguage receives the two-letter code "ja" or "en", not the "ja-JP"/"en-US"
          ' form the TypeANU web branch writes.
          settings.SystemSetting.DisplayLanguage = settings.SystemSetting.CodeFileLanguage
        Case Else

      End Select
    End Sub

    ''' <summary>
    ''' サーバーによって初期設定
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Public Shared Sub InitializeServerSetting(settings As Settings)
      ' Rows are appended to ServerSettings and then read back as ServerSettings(i) or
      ' ServerSettings(0)/(1). This only lines up if the list is empty on entry, so this method is
      ' meant to run once on a fresh Settings object.
      Select Case settings.SystemType
        Case SystemTypes.TypeANT, SystemTypes.TypeANU
          ' TypeANT and TypeANU get five server rows, numbered 0 to 4. Each row uses one TCS-net
          ' line whose first interface is numbered 1.
          For i As Integer = 0 To 4
            settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
            settings.ServerSettings(i).TcsNetCount = 1
            settings.ServerSettings(i).TcsNetInterface(0).InterfaceNo = 1
          Next
          'コンプコン用　PIO
          For i As Integer = 0 To 7
            ' Eight IOKit interfaces are added, each constructed with 16 and OpenContact.
            settings.IOKitSettings.Add(New IOKitInterface(16, SignalLogics.OpenContact))
          Next
          If settings.ServerType = ServerTypes.Compliant_WEB Then
            'TmCS.BMS
            Dim bmsMgr As New Midarel.Manager.BmsManager
            Dim bms As Midarel.Entity.BmsEntity = bmsMgr.GetBmsEntity(settings.SystemType, settings.ServerType)
            ' Only the first default address is used, and only if the bms entity lists at least
            ' one. The subnet mask and gateway are copied either way.
            If bms.DefaultAddress.Count > 0 Then
              settings.ControllerSetting.IPAddress = bms.DefaultAddress(0)
            End If
            settings.ControllerSetting.SubnetMask = bms.DefaultNetMask
            settings.ControllerSetting.DefaultGateway = bms.DefaultGateway
          End If
        Case SystemTypes.TypeABM, SystemTypes.TypeABL, SystemTypes.TypeADH, SystemTypes.TypeAJDH
          ' These types get a single server row, numbered 0.
          settings.ServerSettings.Add(New ServerSetting(0, settings.SystemType))
        Case SystemTypes.TypeIM_BACnet
          ' TypeIM_BACnet gets nine rows, 0 to 8, with no further setup; this is the same result
          ' as Case Else.
          For i As Integer = 0 To 8
            settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
          Next
        Case SystemTypes.TypeBACnet, SystemTypes.BACnet
          ' BACnet types get two rows. Each row has one TCS-net interface numbered 1, and every
          ' channel of every digital I/O interface starts as OpenContact.
          For i As Integer = 0 To 1
            Dim server As New ServerSetting(i, settings.SystemType)
            server.TcsNetCount = 1
            server.TcsNetInterface(0).InterfaceNo = 1
            For j As Integer = 0 To server.DigitalIOInterface.Length - 1
              For k As Integer = 0 To server.DigitalIOInterface(j).Channels.Length - 1
                server.DigitalIOInterface(j).Channels(k).SignalLogic = SignalLogics.OpenContact
              Next
            Next

            ' For Corresponding_BACnet_SELECT, the TCS-net array is padded with blank
            ' RelayInterface entries up to 12. Example: a row with one interface gains 11 blanks,
            ' and one that already has 12 or more is unchanged. CheckCorrectionSetting applies the
            ' same padding to settings that already exist.
            If settings.ServerType = ServerTypes.Corresponding_BACnet_SELECT Then
              Dim lstSetting As List(Of RelayInterface) = New List(Of RelayInterface)(server.TcsNetInterface)
              While lstSetting.Count < 12
                lstSetting.Add(New RelayInterface())
              End While
              server.TcsNetInterface = lstSetting.ToArray()
            End If
            settings.ServerSettings.Add(server)
          Next
          Dim bmsMgr As New Midarel.Manager.BmsManager
          Dim bms As Midarel.Entity.BmsEntity = bmsMgr.GetBmsEntity(settings.SystemType, settings.ServerType)
          ' Row 0 receives only an IP address, while row 1 also gets the subnet mask and gateway.
          ' DefaultAddress(1) is read without a count check, so the bms entity for this type must
          ' supply two addresses. The same holds in the TypeIM and TypeACPDOL branches.
          settings.ServerSettings(0).IPAddress = bms.DefaultAddress(0)
          settings.ServerSettings(1).IPAddress = bms.DefaultAddress(1)
          settings.ServerSettings(1).SubnetMask = bms.DefaultNetMask
          settings.ServerSettings(1).DefaultGateway = bms.DefaultGateway
        ' TypeIM gets the same two-row address layout as BACnet, but without the TCS-net or
        ' digital I/O changes.
        Case SystemTypes.TypeIM
          For i As Integer = 0 To 1
            settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
          Next
          Dim bmsMgr As New Midarel.Manager.BmsManager
          Dim bms As Midarel.Entity.BmsEntity = bmsMgr.GetBmsEntity(settings.SystemType, settings.ServerType)
          settings.ServerSettings(0).IPAddress = bms.DefaultAddress(0)
          settings.ServerSettings(1).IPAddress = bms.DefaultAddress(1)
          settings.ServerSettings(1).SubnetMask = bms.DefaultNetMask
          settings.ServerSettings(1).DefaultGateway = bms.DefaultGateway
        ' TypeACPDOL rows each get one TCS-net interface numbered 1; unlike BACnet, no digital I/O
        ' signal logic is set.
        Case SystemTypes.TypeACPDOL
          For i As Integer = 0 To 1
            Dim server As New ServerSetting(i, settings.SystemType)
            server.TcsNetCount = 1
            server.TcsNetInterface(0).InterfaceNo = 1
            settings.ServerSettings.Add(server)
          Next
          Dim bmsMgr As New Midarel.Manager.BmsManager
          Dim bms As Midarel.Entity.BmsEntity = bmsMgr.GetBmsEntity(settings.SystemType, settings.ServerType)
          settings.ServerSettings(0).IPAddress = bms.DefaultAddress(0)
          settings.ServerSettings(1).IPAddress = bms.DefaultAddress(1)
          settings.ServerSettings(1).SubnetMask = bms.DefaultNetMask
          settings.ServerSettings(1).DefaultGateway = bms.DefaultGateway
        ' TypeSPP builds its single row's addresses from the system model defaults, not from the
        ' bms entity the other branches use.
        Case SystemTypes.TypeSPP
          Dim server As New ServerSetting(0, settings.SystemType)
          server.TcsNetCount = 1
          server.TcsNetInterface(0).InterfaceNo = 1

          Dim SystemModelManager As New Manager.SystemModelDefaultManager
          Dim SystemModelEntity As Entity.SystemModelDefault = SystemModelManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
          server.IPAddress = SystemModelEntity.DefaultIpAddress
          server.SubnetMask = SystemModelEntity.DefaultNetMask
          server.DefaultGateway = SystemModelEntity.DefaultGateway
          settings.ServerSettings.Add(server)
        ' Every remaining type, WifiControl and the touch screen types included, gets nine rows.
        ' This is what lets the WifiControl line below index ServerSettings(0).
        Case Else
          For i As Integer = 0 To 8
            settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
          Next
      End Select
      ' Wifi control's one TCS-net line (the server row's fixed count 1) is interface 1, where WifiControlExcelManager puts every unit.
      If settings.SystemType = SystemTypes.WifiControl Then settings.ServerSettings(0).TcsNetInterface(0).InterfaceNo = 1
      ' A Touch screen controller starts with the one TCS net its server row's minimum asks for, interface 1 (TouchScreenExcelManager clears both before it reads a workbook).
      If settings.SystemType = SystemTypes.MultiLocal OrElse settings.SystemType = SystemTypes.DualLocal Then settings.ControllerSetting.TcsNetCount = 1 : settings.ControllerSetting.TcsNetInterface(0).InterfaceNo = 1
    End Sub

    ''' <summary>
    ''' '間違った設定が入ったを修正します。
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Public Shared Sub CheckCorrectionSetting(settings As Settings)
      ' Only TypeBACnet is corrected; SystemTypes.BACnet and every other type pass through
      ' unchanged.
      Select Case settings.SystemType

        Case SystemTypes.TypeBACnet

          '12chのPulse接点に登録できる機器のビット数を１６bitに拡張するため対応
          If settings.ServerType = ServerTypes.Corresponding_BACnet_SELECT Then
            For Each Setting As ServerSetting In settings.ServerSettings
              ' Padding stops at 12 and never shortens the array, so running this again on
              ' already-corrected settings changes nothing.
              Dim lstSetting As List(Of RelayInterface) = New List(Of RelayInterface)(Setting.TcsNetInterface)
              While lstSetting.Count < 12
                lstSetting.Add(New RelayInterface())
              End While
              Setting.TcsNetInterface = lstSetting.ToArray()
            Next
          End If

      End Select
    End Sub

#End Region

#Region "MakeDioInformation Method"

    ''' <summary>
    ''' ＤＩＯに記載してあるインタフェースをＩＮＤＯＯＲＣＡＰＡＣＩＴＹへ変換する
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MakeDioInformation(settings As Settings) As Dictionary(Of Integer, IndoorCapacity)
      ' Every type except TypeANU returns an empty dictionary.
      Dim dicIndoorCapacities As New Dictionary(Of Integer, IndoorCapacity)
      Select Case settings.SystemType
        Case SystemTypes.TypeANU
          '接続されている室外機を先に取出し
          Dim linkList As New List(Of Integer)
          ' The CapacityNo of each outdoor-type entry in the zone's indoor list is collected
          ' first, so the channel loop can mark which channels lead to an outdoor unit.
          For Each indoor As IndoorSetting In settings.ZoneSetting.GetIndoorList()
            If indoor.ModelType = ModelTypes.Outdoor Then
              linkList.Add(indoor.CapacityNo)
            End If
          Next
          'ＤＩＯにある接続外機をインドアキャパシティに変換する
          For dioNo As Integer = 0 To settings.ControllerSetting.DigitalIOCount - 1
            ' Only the first DigitalIOCount interfaces of the controller are scanned; slots beyond
            ' the count are ignored.
            Dim DioIF As RelayInterface = settings.ControllerSetting.DigitalIOInterface(dioNo)
            For chNo As Integer = 0 To DioIF.Channels.Length - 1
              Dim ch As Channel = DioIF.Channels(chNo)
              ' Only channels set to RemoteCtrlOrStatusMonitoring become capacities; channels with
              ' any other function are skipped.
              If ch.IOFunction = IOFunctions.RemoteCtrlOrStatusMonitoring Then
                Dim capacity As New IndoorCapacity()
                ' The key is the unique interface number for server 0, this DIO and this channel.
                ' Dictionary.Add throws ArgumentException if two channels ever produce the same
                ' number.
                capacity.No = settings.GetInterfaceUniqueNo(0, dioNo, chNo, IFFunctions.DigitalIO)
                capacity.Name = ch.Name
                ' Converting the Boolean gives 1 when the channel's unique number matches an
                ' outdoor CapacityNo and 0 otherwise. Example: if the outdoor list holds 12 and
                ' this channel's number is 12, OutdoorNo is 1.
                capacity.OutdoorNo = Convert.ToInt32(linkList.Contains(capacity.No))
                dicIndoorCapacities.Add(capacity.No, capacity)
              End If
            Next
          Next

        Case Else
          dicIndoorCapacities.Clear()
      End Select
      Return dicIndoorCapacities
    End Function

#End Region

#Region "SetSystemServerType And GetSystemServerType Methods"

    ''' <summary>
    ''' システムID・サーバータイプ→システムサーバータイプへ
    ''' </summary>
    ''' <param name="systemType"></param>
    ''' <param name="serverType"></param>
    ''' <returns></returns>
    ''' <remarks>システムIDとサーバタイプをシステムサーバータイプに合わせる</remarks>
    Public Shared Function GetSystemServerType(systemType As SystemTypes, serverType As ServerTypes) As Integer
      ' Example: system type 3 with server type 5 gives 305. SetSystemServerType reverses this
      ' exactly only while the server type stays below 100.
      Return systemType * 100 + serverType
    End Function

    ''' <summary>
    ''' システムタイプをシステムキーに合わせる
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="systemType"></param>
    ''' <param name="serverType"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetSystemServerType(value As Object, ByRef systemType As SystemTypes, ByRef serverType As ServerTypes)
      ' A value that is not a boxed Integer (Nothing, a Long, a string) leaves both ByRef
      ' arguments unchanged.
      If TypeOf value Is Integer Then
        SetSystemServerType(Convert.ToInt32(value), systemType, serverType)
      End If
    End Sub

    ''' <summary>
    '''フィールドシステム（${1};${2}）→システムID・サーバータイプへ
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="systemType"></param>
    ''' <param name="serverType"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetSystemServerType(value As Integer, ByRef systemType As SystemTypes, ByRef serverType As ServerTypes)
      ' Integer division and Mod split the packed value back apart. Example: 305 \ 100 = 3 for the
      ' system type and 305 Mod 100 = 5 for the server type.
      systemType = value \ 100
      serverType = value Mod 100
    End Sub

#End Region

#Region "Other"

    ''' <summary>
    ''' コントロールモードを初期化
    ''' </summary>
    ''' <param name="indoorSetting"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InitializeControlModeEntity(indoorSetting As IndoorSetting, temperature As TemperatureUnits, serverType As ServerTypes) As ControlModeEntity
      ' A fresh entity is returned with only the flags the matching case sets. Server types
      ' outside the three cases below get it with every member at its default.
      Dim mode As New ControlModeEntity()
      Select Case serverType
        Case ServerTypes.Compliant_BACnet_JAPAN, _
                 ServerTypes.Compliant_BACnet_GC, _
                 ServerTypes.Compliant_BACnet_USA
          ' Select Case True runs the first Case whose expression is True. Here that means any
          ' unit with IsMulti or IsCustom set.
          Select Case True
            Case indoorSetting.IsMulti, indoorSetting.IsCustom
              '自動（運転）
              mode.ModeHeat = True
              mode.ModeCool = True
              mode.ModeDry = True
              mode.ModeFan = True
              mode.ModeAuto = True
              mode.AirCapacity = True
              ' Fahrenheit gets 18–29 and CelsiusKansaiElectronic gets 64–84. Any other unit, such
              ' as plain Celsius, leaves TemperatureMIN and TemperatureMAX at the entity defaults.
              Select Case temperature
                Case TemperatureUnits.Fahrenheit
                  mode.TemperatureMIN = 18
                  mode.TemperatureMAX = 29
                Case TemperatureUnits.CelsiusKansaiElectronic
                  mode.TemperatureMIN = 64
                  mode.TemperatureMAX = 84
              End Select
          End Select
        ' Compared with the Compliant types, Corresponding_BACnet_GC splits the air capacity into
        ' Auto, HH, H and L, and also enables ventilation status.
        Case ServerTypes.Corresponding_BACnet_GC
          Select Case True
            Case indoorSetting.IsMulti, indoorSetting.IsCustom
              '基本台数（全てTrue）
              mode.ModeHeat = True
              mode.ModeCool = True
              mode.ModeDry = True
              mode.ModeFan = True
              mode.ModeAuto = True
              mode.AirCapacityAuto = True
              mode.AirCapacityHH = True
              mode.AirCapacityH = True
              mode.AirCapacityL = True
              mode.VentilationStatus = True
              Select Case temperature
                Case TemperatureUnits.Fahrenheit
                  mode.TemperatureMIN = 18
                  mode.TemperatureMAX = 29
                Case TemperatureUnits.CelsiusKansaiElectronic
                  mode.TemperatureMIN = 64
                  mode.TemperatureMAX = 84
              End Select
            ' FSU_PACKAIR is reached only when the unit is neither multi nor custom, because the
            ' first Case wins. It gets ventilation capacity and mode flags only, with no cooling
            ' or heating modes.
            Case indoorSetting.ModelType = ModelTypes.FSU_PACKAIR
              mode.VentilationCapacityH = True
              mode.VentilationCapacityL = True
              mode.VentilationModeNormal = True
              mode.VentilationModeHeat = True
              mode.VentilationModeAuto = True
          End Select
        Case ServerTypes.Corresponding_BACnet_SELECT
          Select Case True
            Case indoorSetting.IsMulti, indoorSetting.IsCustom
              '基本台数（全てTrue）
              mode.ModeHeat = True
              mode.ModeCool = True
              mode.ModeDry = True
              mode.ModeFan = True
              mode.ModeAuto = True
              Select Case temperature
                Case TemperatureUnits.Fahrenheit
                  mode.TemperatureMIN = 18
                  mode.TemperatureMAX = 29
                Case TemperatureUnits.CelsiusKansaiElectronic
                  mode.TemperatureMIN = 64
                  mode.TemperatureMAX = 84
              End Select

              '増設可能な換気を追加する
              If indoorSetting.IsMulti AndAlso indoorSetting.ModelType = ModelTypes.Ventilation_Corresponding_BACnet_SELECT_FUSION Then
                '換気状態
                mode.VentilationStatus = True
                '換気運転モード:換気
                mode.VentilationModeHeat = True
                '換気運転モード:自動
                mode.VentilationModeAuto = True
                '換気風量:H
                mode.VentilationCapacityH = True
                '換気風量:L
                mode.VentilationCapacityL = True
              End If

            ' Under SELECT, FSU_PACKAIR also gets the 24-hour ventilation mode, which the
            ' Corresponding_BACnet_GC case does not set.
            Case indoorSetting.ModelType = ModelTypes.FSU_PACKAIR
              '換気運転モード:通常
              mode.VentilationModeNormal = True
              '換気運転モード:換気
              mode.VentilationModeHeat = True
              '換気運転モード:自動
              mode.VentilationModeAuto = True
              '換気運転モード:２４時間
              mode.VentilationMode24H = True
              '換気風量:H
              mode.VentilationCapacityH = True
              '換気風量:L
              mode.VentilationCapacityL = True
          End Select
        Case Else

      End Select
      Return mode
    End Function

    ''' <summary>
    ''' 室内機台数の取得
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <param name="indoorList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIndoorCount(settings As Settings, ByVal indoorList As List(Of IndoorSetting)) As Integer
      Dim count As Integer = 0
      Dim indoor As IndoorSetting = Nothing
      'BACNET固有設定より室内機台数を取得
      Select Case settings.SystemType
        Case SystemTypes.TypeBACnet, SystemTypes.BACnet
          ' With MultiControl, only parent units are counted. Example: three parents each with two
          ' children, nine entries in all, gives 3. Every other setting, and every non-BACnet
          ' type, returns the full list size.
          If settings.BACnetSetting.IndoorCountType = IndoorCountTypes.MultiControl Then
            For Each indoor In indoorList
              If indoor.IsParent Then
                count += 1
              End If
            Next
          Else
            count = indoorList.Count
          End If
        Case Else
          count = indoorList.Count
      End Select

      Return count
    End Function

    ''' <summary>
    '''BACnetサーバータイプを取得
    ''' </summary>
    ''' <param name="menuIndex">画面にclickし、menuitemのindex,default 0</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBACnetServerType(menuIndex As Integer) As ServerTypes
      Dim bmsMgr As New Midarel.Manager.BmsManager
      ' The country comes from the TypeBACnet bms entity, not from the settings being edited. A
      ' country other than the three listed returns ServerTypes.None.
      Dim bms As Midarel.Entity.BmsEntity = bmsMgr.GetBmsEntity(SystemTypes.TypeBACnet)
      Dim bacnetServer As ServerTypes = ServerTypes.None
      Select Case bms.CountryType
        Case CountryTypes.JAPAN
          bacnetServer = ServerTypes.Compliant_BACnet_JAPAN
        Case CountryTypes.TAIWAN
          ' menuIndex 1 selects the second menu entry; 0 or any other value falls back to the
          ' first.
          If menuIndex = 1 Then
            bacnetServer = ServerTypes.Compliant_BACnet_SELECT
          Else
            bacnetServer = ServerTypes.Compliant_BACnet_GC
          End If
        Case CountryTypes.USA
          If menuIndex = 1 Then
            bacnetServer = ServerTypes.Compliant_BACnet_SELECT_JAPAN
          Else
            bacnetServer = ServerTypes.Compliant_BACnet_USA
          End If
      End Select
      Return bacnetServer
    End Function

    ''' <summary>
    ''' タッチ画面最新版かどうか
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckTouchScreenNewVersion(settings As Settings) As Boolean
      Dim vals As KeyValueEntity = settings.Options.GetKeyValueEntity(MakeVersionKey)
      ' Returns True whenever the MakeVersion option is present, whatever its value. In this file,
      ' only InitializeSystemSetting's TypeANU web branch writes that option.
      Return Not vals Is Nothing
    End Function

    ''' <summary>
    ''' 機能が割り当てされていないチャンネルがあるかどうか
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function HasNoFunctionChannel(settings As Settings) As Boolean
      ' The digital I/O and TCS-net interfaces each server uses (its counts) are checked, then the built-in I/O, then
      ' pulse input and output. The search returns on the first interface whose channels are all
      ' None.
      For Each relayInterfaces As RelayInterface() In GetUsingDigitalIOInterfaces(settings)
        ' The iterators are lazy, so once a match returns True, the later interfaces, including
        ' the merged built-in I/O, are never built.
        If HasNoFunctionChannel(relayInterfaces) Then
          Return True
        End If
      Next
      For Each relayInterfaces As RelayInterface() In GetUsingPulseInterfaces(settings)
        If HasNoFunctionChannel(relayInterfaces) Then
          Return True
        End If
      Next
      Return False
    End Function
    ''' <summary>
    ''' True only when some interface has at least one channel and every one of its channels is
    ''' None. An interface with even one assigned channel does not count. Example: channels None,
    ''' None, None gives True; None, DigitalInput gives False for that interface.
    ''' </summary>
    Private Shared Function HasNoFunctionChannel(relayInterfaces As RelayInterface()) As Boolean
      For Each relay As RelayInterface In relayInterfaces
        ' An interface with no channels (a TCS-net line) has no point to release, so it is
        ' skipped. A Channels array of Nothing throws ArgumentNullException.
        If relay.Channels.Length > 0 AndAlso Array.TrueForAll(relay.Channels, Function(ch As Channel) As Boolean
                                              Return ch.IOFunction = IOFunctions.None
                                            End Function) Then
          Return True
        End If
      Next
      Return False
    End Function

    ''' <summary>
    ''' システムタイプ、サーバタイプからシステム形名Noを取得します。
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">サーバタイプ</param>
    ''' <param name="throwException">例外スローフラグ</param>
    ''' <returns>システム形名No</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSystemModelNo(systemType As SystemTypes, serverType As ServerTypes, Optional throwException As Boolean = True) As Integer
      Dim bmsMgr As New Midarel.Manager.BmsManager
      Dim bms As Midarel.Entity.BmsEntity = bmsMgr.GetBmsEntity(systemType, serverType)
      ' If no bms entity exists for this type pair, the method returns 0 when throwException is
      ' False and throws ArgumentException otherwise.
      If bms Is Nothing Then
        If throwException = False Then
          Return 0
        End If
        Throw New ArgumentException("対応するシステム設定が存在しません。")
      End If

      Dim kv As KeyValueEntity = bms.Options.GetKeyValueEntity("DefaultModelNo")
      Dim modelNo As Integer = 0
      ' A missing DefaultModelNo option, or one that is not an integer, is handled the same way.
      ' With throwException False, a caller cannot tell this case from a stored model number of 0.
      If kv Is Nothing OrElse Integer.TryParse(kv.Value, modelNo) = False Then
        If throwException = False Then
          Return 0
        End If
        Throw New ArgumentException("対応するシステム設定にデフォルトのシステム形名Noが存在しません。")
      End If
      Return modelNo
    End Function

    ''' <summary>
    ''' システム名称を取得します。
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="messageManager">メッセージマネージャ</param>
    ''' <returns>システム名称</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSystemName(systemType As SystemTypes, messageManager As PSC.Framework.UI.Forms.Control.MessageManager) As String
      Dim systemName As String = String.Empty
      ' Each type maps to one message number in the message manager. A type with no case, such as
      ' TypeABL or TypeIM_BACnet's siblings not listed, returns String.Empty.
      Select Case systemType
        Case SystemTypes.TypeANU, SystemTypes.TypeANT
          systemName = messageManager.GetMessage(7)
        Case SystemTypes.TypeABM
          systemName = messageManager.GetMessage(8)
        Case SystemTypes.TypeADH
          systemName = messageManager.GetMessage(9)
        Case SystemTypes.TypeAJDH
          systemName = messageManager.GetMessage(10)
        Case SystemTypes.TypeIM_BACnet
          systemName = messageManager.GetMessage(11)
        Case SystemTypes.TypeBACnet, SystemTypes.BACnet
          systemName = messageManager.GetMessage(15)
        Case SystemTypes.TypeIM
          systemName = messageManager.GetMessage(20)
        Case SystemTypes.TypeACPDOL
          systemName = messageManager.GetMessage(22)
        Case SystemTypes.TypeSPP
          systemName = messageManager.GetMessage(23)
        Case SystemTypes.MultiLocal, SystemTypes.DualLocal
          systemName = messageManager.GetMessage(24)
        Case SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
          systemName = messageManager.GetMessage(25)
        Case SystemTypes.Web
          systemName = messageManager.GetMessage(26)
        Case SystemTypes.ChillerRemote
          systemName = messageManager.GetMessage(27)
        Case SystemTypes.MultiRemote
          systemName = messageManager.GetMessage(28)
        Case SystemTypes.WifiControl
          systemName = messageManager.GetMessage(29)
      End Select

      Return systemName
    End Function

    ''' <summary>
    ''' メイン画面機器毎設定で使用するサーバ設定を取得します。
    ''' </summary>
    ''' <param name="settings">設定エンティティ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetServerSetting(settings As Settings) As ServerSetting
      Dim ret As ServerSetting = Nothing
      ' TypeANU uses the controller row, and the TypeABM family uses the compliant row. BACnet,
      ' TypeIM and TypeACPDOL use row 1, which InitializeServerSetting gives the full address set,
      ' and TypeSPP uses its only row, 0. Any other type, including TypeANT and
      ' SystemTypes.BACnet, returns Nothing.
      Select Case settings.SystemType
        Case SystemTypes.TypeANU
          ret = settings.ControllerSetting
        Case SystemTypes.TypeABM, SystemTypes.TypeABL, SystemTypes.TypeADH, SystemTypes.TypeAJDH
          ret = settings.CompliantSetting
        Case SystemTypes.TypeBACnet, SystemTypes.TypeIM, SystemTypes.TypeACPDOL
          ret = settings.ServerSettings(1)
        Case SystemTypes.TypeSPP
          ret = settings.ServerSettings(0)
      End Select
      Return ret
    End Function

    ''' <summary>
    ''' TcsNet/Pulseインタフェースを取得します
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Iterator Function GetUsingDigitalIOInterfaces(settings As Settings) As IEnumerable(Of RelayInterface())
      ' Each server's digital I/O and TCS-net arrays are cut to their configured counts, so unused
      ' trailing slots are not checked for missing functions.
      For Each server As ServerSetting In settings.ServerSettings
        Yield ArrayTake(server.DigitalIOInterface, server.DigitalIOCount)
        Yield ArrayTake(server.TcsNetInterface, server.TcsNetCount)
      Next
      ' The built-in I/O channels are merged into one interface so they are judged together. It is
      ' reported only when every built-in channel is None.
      ' The built-in I/O is in use only where it is enabled (as the digital I/O sheet shows it).
      If settings.SystemSetting.ControllerBuiltInIO = Permissions.Enable Then Yield New RelayInterface() {MergeBuildInDigitalIO(settings)}
    End Function

    ''' <summary>
    ''' The pulse input and output arrays are yielded whole, with no count applied, so every slot in
    ''' them is checked.
    ''' </summary>
    Private Shared Iterator Function GetUsingPulseInterfaces(settings As Settings) As IEnumerable(Of RelayInterface())
      For Each server As ServerSetting In settings.ServerSettings
        Yield server.PulseInputInterface
        Yield server.PulseOutputInterface
      Next
    End Function

    ''' <summary>
    ''' The channels of every built-in I/O interface are concatenated in order into a new
    ''' RelayInterface; the new interface's other members keep their constructor defaults.
    ''' </summary>
    Private Shared Function MergeBuildInDigitalIO(settings As Settings) As RelayInterface
      Dim channels As New List(Of Channel)()
      For Each relay As RelayInterface In settings.ControllerBuildInSetting.IOInterface
        channels.AddRange(relay.Channels)
      Next
      Dim buildInRelayInterface As New RelayInterface()
      buildInRelayInterface.Channels = channels.ToArray()
      Return buildInRelayInterface
    End Function

    Private Shared Function ArrayTake(Of T)(source As T(), length As Integer) As T()
      ' New T(length - 1) creates exactly length elements, and a length of 0 gives an empty array.
      ' Example: a count of 2 over a four-element array returns its first two elements. A length
      ' larger than the source makes Array.Copy throw ArgumentException.
      Dim ret As T() = New T(length - 1) {}
      Array.Copy(source, ret, length)
      Return ret
    End Function

#End Region


  End Class
End Namespace
