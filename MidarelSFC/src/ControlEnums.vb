' Column and row positions for the control-setting sheets, and the choice lists those sheets use.
' The sheets are foreign device, partner, indoor, object, priority, mode and link. The choice
' lists are event mode, limit, status flag, demand rates, demand indoor actions and the kind of
' control sheet. Most column enums count from 0 in declared order. Where a PSC
' Framework.Attribute.Value is attached, it carries a second value that can differ from the
' member's own number.
Imports PSC

#Region "制御設定 伝送設定"

''' <summary>制御設定　外部機器設定シートの列</summary>
''' <remarks></remarks>
Public Enum ControlForeignDeviceSettingColumns
    IPAddress = 0
    SubnetMask
    PortNo
    TransmissionInterval
End Enum

''' <summary>制御設定　パートナー設定シートの列</summary>
''' <remarks></remarks>
Public Enum ControlPartnerSettingColumns
    IPAddress = 0
End Enum

''' <summary>制御設定　対室設定シートの行</summary>
''' <remarks></remarks>
Public Enum ControlIndoorSettingColumns
    No = 0
    IF_No
    LineAddress
    IndoorNo
    IndoorLineName
    ControlSettingStart
End Enum

''' <summary>制御設定　オブジェクト設定シート　行名</summary>
''' <remarks></remarks>
Public Enum ControlObjectSettingColumns
    ObjectName = 0
    ObjectType
    EventMode
    EventJudgeTime
    CovOnOff
    EventState
    StatusFlags
    LimitEnable
    EventPriority
End Enum

''' <summary>制御設定　オブジェクト設定シート　選択リスト:イベントモード</summary>
''' <remarks></remarks>
Public Enum ControlObjectEventTypes
    ''' <summary>
    ''' The members take the implicit values 0, 1 and 2, while the attributes give 4, 1 and 2, so
    ''' NORMAL's number and its attribute value differ.
    ''' </summary>
    <Framework.Attribute.Value(4)>
    NORMAL
    <Framework.Attribute.Value(1)>
    OFFNORMAL
    <Framework.Attribute.Value(2)>
    FAULT
End Enum

''' <summary> 制御設定　オブジェクト設定シート　許容範囲(限度)</summary>
Public Enum ControlObjectLimitTypes
    ''' <summary>
    ''' Member numbers 0, 1 and 2 map to attribute values 1, 2 and Nothing, so each limit's
    ''' attribute value is one higher than its member number.
    ''' </summary>
    <Framework.Attribute.Value(1)>
    lowLimitEnable = 0
    <Framework.Attribute.Value(2)>
    highLimitEnable = 1
    <Framework.Attribute.Value(Nothing)>
    Blank = 2
End Enum

''' <summary> 制御設定　オブジェクト設定シート　状態フラグ </summary>
Public Enum ControlObjectStatusTypes
    INALARM = 0
    FAULT = 1
    Blank = 2
End Enum

''' <summary>制御設定　優先順位設定シートの行</summary>
Public Enum ControlPrioritySettingColumns
    ObjectName = 0
    Priority
End Enum

''' <summary>課金制御設定一覧の種別</summary>
Public Enum DemandOutdoorTypes
    ''' <summary>
    ''' Each rate's number equals the figure in its name, so a cast to Integer yields 0, 60, 70, 80
    ''' or 90; None is -1.
    ''' </summary>
    None = -1
    DemandRate0 = 0
    DemandRate60 = 60
    DemandRate70 = 70
    DemandRate80 = 80
    DemandRate90 = 90
End Enum

''' <summary>課金制御設定一覧の室内ユニット制御の種別</summary>
Public Enum DemandIndoorTypes
    None = -1
    DemandStop = 0
    MaxSave = 1
    HalfSave = 2
    MinSave = 3
    ''' <summary>
    ''' Values are grouped by tens: 0 to 3 for stop and the save levels, 10 to 14 for the thermo-off
    ''' variants, and 20 and 30 for the last two.
    ''' </summary>
    ThermoOff = 10
    ThermoOff10sec = 11
    ThermoOff20sec = 12
    ThermoOff30sec = 13
    ThermoOff60sec = 14
    SendAir = 20
    RunForbid = 30
End Enum

''' <summary>制御設定　室内ユニット設定シートの列</summary>
Public Enum ControlModeSettingColumns
    No = 0
    IF_No
    LineAddress
    IndoorNo
    IndoorLineName
    ModeHeat
    ModeCool
    ModeFan
    ModeDry
    ModeAuto
    TemperatureMIN
    TemperatureMAX
    AirDirection
    AirCapacity
    AirCapacityAuto
    AirCapacityHH
    AirCapacityH
    AirCapacityL
    AirCapacityHP
    AirCapacityLP
    VentilationStatus
    VentilationCapacityH
    VentilationCapacityL
    VentilationCapacityU
    VentilationModeNormal
    VentilationModeHeat
    VentilationModeAuto
    VentilationMode24H
    VentilationModeNight
End Enum

#End Region

''' <summary>制御設定　対室設定List上の方向</summary>
''' <remarks></remarks>
Public Enum ControlInputSettingTypes
    None
    Setting
End Enum

Public Enum ControlLinkSettingColumns
    No = 0
    ServerNo
    SignalNo
    DeviceObjectNo
    ''' <summary>
    ''' The only column in this enum with an attribute, holding the text "IPAddress".
    ''' </summary>
    <Framework.Attribute.Value("IPAddress")>
    DeviceIpAddress
    DevicePortNo
    LinkSignalName
    LinkFunction
    LinkObjectType
    LinkObjectNo
    LinkSignalLogical
    LinkGeneralSignal
    Sort
End Enum

''' <summary>制御設定シートの種別</summary>
Public Enum ControlSheetTypes
    ''' <summary>
    ''' Each attribute text repeats its member name, except None, and the numbers 0 to 7 run in
    ''' declared order.
    ''' </summary>
    <Framework.Attribute.Value("")>
    None = 0
    <Framework.Attribute.Value("Demand")>
    Demand = 1
    <Framework.Attribute.Value("FireAlarm")>
    FireAlarm = 2
    <Framework.Attribute.Value("PowerOutage")>
    PowerOutage = 3
    <Framework.Attribute.Value("Security")>
    Security = 4
    <Framework.Attribute.Value("PrivatePowerGeneration")>
    PrivatePowerGeneration = 5
    <Framework.Attribute.Value("General")>
    General = 6
    <Framework.Attribute.Value("Mode")>
    Mode = 7
End Enum
