''' <summary>
''' Columns of the indoor unit sheet (shtIndoor) as Sheets/IndoorSheets.vb names them; the
''' positions are those of IndoorSettingColumns.
''' </summary>
Public Enum ElementIndex
    ''' <summary>
    ''' Each value is taken from the matching IndoorSettingColumns member, so reordering or
    ''' inserting members here changes no numbers, while a column moved in IndoorSettingColumns
    ''' moves here too.
    ''' </summary>
    Server = IndoorSettingColumns.Server
    InterfaceNo = IndoorSettingColumns.InterfaceNo
    CentralAddress = IndoorSettingColumns.CentralAddress
    LineAddress = IndoorSettingColumns.LineAddress
    ModelNo = IndoorSettingColumns.ModelNo
    ModelID = IndoorSettingColumns.ModelID
    ParentID = IndoorSettingColumns.ParentID
    ModelName = IndoorSettingColumns.ModelName
    UnitName = IndoorSettingColumns.UnitName
    ''' <summary>
    ''' FloorNo, TenantNo and AreaNo take their values from the differently named Floor, Tenant and
    ''' Area columns.
    ''' </summary>
    FloorNo = IndoorSettingColumns.Floor
    TenantNo = IndoorSettingColumns.Tenant
    AreaNo = IndoorSettingColumns.Area
    DoorLockChannel = IndoorSettingColumns.DoorLockChannel
    FireAlarmChannel = IndoorSettingColumns.FireAlarmChannel
    PowerMeterChannel = IndoorSettingColumns.PowerMeterChannel
    FileWrite = IndoorSettingColumns.FileWrite
    GeneralPurposeInterfaceIndoor = IndoorSettingColumns.GeneralPurposeInterfaceIndoor
    GeneralPurposeInterfaceOutdoor = IndoorSettingColumns.GeneralPurposeInterfaceOutdoor
    OutdoorUnitNo = IndoorSettingColumns.OutdoorUnitNo
    LocalSerialNo = IndoorSettingColumns.LocalSerialNo
End Enum
