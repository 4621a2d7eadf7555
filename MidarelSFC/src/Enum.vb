' Declares enumerations naming the columns, rows and choices for settings tables, the upload list,
' the pulse data sheet, the zone name lists and USB output. No member is given an explicit value,
' so each member's number is its zero-based position in declaration order. Any code that uses
' these members as positions depends on that order not changing. Option Strict forbids implicit
' narrowing, so turning an Integer back into one of these enums needs an explicit conversion.
Option Explicit On
Option Strict On

Imports PSC.Framework.Attribute

''' <summary>ゾーン名設定表の列情報を定義します</summary>
Public Enum ZoneNameSettingColumns
    ''' <summary>No.	 </summary>
    No
    ''' <summary>名称</summary>
    Name
    ''' <summary>集計区分</summary>
    TallyClassification
    ''' <summary>月報テナントNo</summary>
    MonthlyReportTenantNo
    ''' <summary>一覧表示有効</summary>
    ListDisplayValidity
End Enum

''' <summary>アップロード一覧表の列位置を定義します</summary>
Public Enum UploadColumns
    ''' <summary>
    ''' FileName is 0 and Update is 6, so inserting a member here would shift every later column.
    ''' </summary>
    FileName
    Size
    Modified
    Found
    Backup
    ''' <summary>
    ''' The brackets make this an escaped identifier, and the member is still referred to as Delete.
    ''' </summary>
    [Delete]
    Update
End Enum

''' <summary>システム設定の行情報を格納します</summary>
Public Enum SystemSettingRows
    ''' <summary>
    ''' BuildingName is 0 and Contact10 is 82, so the rows of other system types start at 83 with
    ''' AEMSFLDOption.
    ''' </summary>
    BuildingName
    ControllerNo
    IntegrationServer
    GatewayCount
    ControllerBuiltInIO
    IOKitCount
    IndoorUnitCount
    DailyReport
    MonthlyReport
    LinkageLockCentralizedControl
    DateTimeFormat
    FirstDayOfWeek
    ScheduleOperationCentralizedControl
    PulseConstants
    EnergyMonitoring
    DivideType
    ReportByBill
    WholeBuildingDisplayMode
    NumberOfBlockDisplayButtons
    NumberOfTenantDisplayButtons
    NumberOfAreaDisplayButtons
    NumberOfRCGroupIndoorDisplayButtons
    ScheduleSettingUnit
    FilterSignView
    BackLightSaveCount
    DisplayLanguage
    CodeFileLanguage
    CodeFileAndTreeLanguage
    TemperatureInterval
    TemperatureUnit
    TemperatureGraphDisplayMinimum
    TemperatureGraphDisplayMaximum
    SignalLogic
    ProcessFireAlarm
    ProcessPowerOutage
    ProcessPrivatePowerGeneration
    ProcessSecurity
    ProcessGeneral
    ProcessDemand
    ReturnMethodFireAlarm
    ReturnMethodPowerOutage
    PriorityArrayDetect
    EventPriority
    TogetherSmartManager
    TogetherTouchController
    TogetherRemoteMonitoring
    TogetherRemoteMonitoringType
    AllowedSchedule
    AllowedCalendar
    AllowedTrendLogReadRange
    AllowedAccumulator
    AllowedSubscribeCOV
    AllowedCommandFailuerNotice
    DefaultPresentValue
    CorrectSummerTime
    AssignAllFlapInGroup
    MemoryRefresh
    WebRebootTime
    ''' <summary>
    ''' These four members carry the Value attribute, three with the argument "Integer" and
    ''' DeviceInstanceNumber with none. The attribute does not change their numbers.
    ''' </summary>
    <Value("Integer")> ListeningPort
    <Value("Integer")> BroadcastPort
    <Value()> DeviceInstanceNumber
    <Value("Integer")> InstanceNumberSetting
    SwitchStartMode
    SwitchCentralAddress
    SwitchCommandIndoorConnection
    AllowedOutputAlertHistory
    EnabledWindVelocity5Speed
    DetailSettingMode
    ConnectionSiteRegion
    UsageCloud
    AllowedDualSetPointSchedule
    AllowedMiddleEastESMA
    LocalID
    Contact1
    Contact2
    Contact3
    Contact4
    Contact5
    Contact6
    Contact7
    Contact8
    Contact9
    Contact10
    ' Rows of other system types (after Contact10 so the rows above keep their numbers)
    AEMSFLDOption
    AEMSProjectName
    AEMSSystemName
    AEMSSystemNo
    AdjustDay
    AdjustTime
    ''' <summary>
    ''' This member is separate from AllowedDualSetPointSchedule, which is 70 while this one is 89.
    ''' AllowMiddleEastESMA (90) and AllowedMiddleEastESMA (71) likewise have different numbers.
    ''' </summary>
    AllowDualSetPointSchedule
    AllowMiddleEastESMA
    AutoFunction
    AutoMode
    ChangeExternalZoneContact
    CountryType
    DHCP
    DefaultGatewayAddress
    DualSetPointConnection
    EnergyMonitoringDuringWarmUp
    ExternalInterface
    ExternalInterfaceConnectedRemote
    ExternalLegibleMatchingAddressSetting
    GlobalIP
    GraphMainTainanceTemperature
    GraphicDisplay
    HeatingMode
    HotelFunction
    IndoorLEVBackupControl
    IndoorLEVControl
    KPICSV
    LonWorksChangeMonitoringData
    LonWorksConnectDirectLonw
    LonWorksDecimalPoint
    LonWorksInputDataSent
    MailSenderAddress
    MaximumGroup
    MaximumGroupControl
    MaximumHotelControl
    MaximumIndoor
    MaximumOutdoor
    NMANotificationDetail
    NMANotificationDetail_BACnetToSc
    NMAPort
    NumberOfFCB
    OperationMode
    PeakCutCameraRate
    PeakCutCameraRateRelation
    ProjectName
    SNMP
    ServerCoolingDryModeUse
    ServerDryMode
    ServerType
    SubnetMask
    SummerTime
    SummerTimeEnd
    SummerTimeStart
    SynchronizeNTPServer
    SystemModel
    SystemVoltage
    TimeZone
    Unification
    UseTogether
    UsingTogetherRemoteMonitoring
End Enum

''' <summary>室外設定の列位置を定義します</summary>
Public Enum OutdoorSettingColumns
    ''' <summary>
    ''' Server is 0 and PowerMeterIoNo is 12.
    ''' </summary>
    Server
    InterfaceNo
    LineAddress
    CombinationModel
    ModelName
    UnitName
    ModelNo
    PowerMeterChannel
    FileWrite
    LocalSerialNo
    ParentID
    ModelID
    PowerMeterIoNo
End Enum

''' <summary>サーバー設定の列を定義します</summary>
Public Enum ServerSettingColumns
    ''' <summary>
    ''' Name is 0 and Dns is 9.
    ''' </summary>
    Name
    AddressSettingType
    IPAddress
    SubnetMask
    DefaultGateway
    TcsNetCount
    DigitalIOCount
    PulseCount
    Proxy
    Dns
End Enum

''' <summary>パルスデータシートの列を定義します</summary>
Public Enum PulseDataSheetColumns
    ''' <summary>
    ''' InterfaceNo is 0 and PowerCountValue is 8. The pulse and power groups each list their start,
    ''' present and count values in the same order.
    ''' </summary>
    InterfaceNo
    ChannelNo
    ConstantPulse
    PulseStartValue
    PulsePresentValue
    PulseCountValue
    PowerStartValue
    PowerPresentValue
    PowerCountValue
End Enum

''' <summary>
''' Floor through Area take 0 to 3, and the monthly report members start at 4.
''' </summary>
Public Enum ZoneNameItems
    Floor
    MonthlyReportTenant
    Tenant
    Area
    ' The name lists of the monthly report items follow the four lists of the zone name combo.
    MonthlyReportSummary
    MonthlyReportZoneAggregation
    MonthlyReportDetail
End Enum

''' <summary>
''' Usually is 0, so it is also the value of a UsbOutputTypes variable that is never assigned.
''' AllFile is 1.
''' </summary>
Public Enum UsbOutputTypes
    Usually
    AllFile
End Enum
