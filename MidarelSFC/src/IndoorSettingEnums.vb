''' <remarks>集中コント時向上、集中コント対室ON/OFF制御設定　共通使用</remarks>
Public Enum IndoorSettingColumns
    Server = 0
    InterfaceNo
    CentralAddress
    LineAddress
    ModelNo
    ModelID
    ParentID
    ModelName
    UnitName
    Floor
    Tenant
    Area
    DoorLockChannel
    FireAlarmChannel
    PowerMeterChannel
    FileWrite
    GeneralPurposeInterfaceIndoor
    GeneralPurposeInterfaceOutdoor
    OutdoorUnitNo
    LocalSerialNo
    PowerMeterIoNo
    SortString
End Enum

Public Enum GroupTypes
    Individual = 0
    Parent
    Child
    ''' <summary>
    ''' Aliases: None shares 0 with Individual, Master shares 1 with Parent and Companion shares 2
    ''' with Child, so StringUtility.GetMatchEnum("Master", ...) yields the same value as Parent.
    ''' </summary>
    None = Individual
    Master = Parent
    Companion = Child
End Enum
