''' <summary>
''' Consecutive zero-based column indexes, from ModelNo at 0 through OutdoorNo at 5.
''' </summary>
Public Enum CustomSettingColumns
    ModelNo = 0
    ModelName
    OutdoorUnitAddress
    PowerMeterChannel
    FileWrite
    OutdoorNo
End Enum
