''' <summary>課金制御ファイルシートの列挙体</summary>
''' <remarks></remarks>
Public Enum DemandIndoorSettingColumns
    No = 0
    Floor
    Tenant
    Area
    IndoorLineName
    DemandSettingStart
End Enum

''' <summary>
''' Same layout length as the indoor enum above, with DemandSettingStart also at index 5.
''' </summary>
Public Enum DemandOutdoorSettingColumns
    No = 0
    InterfaceNo
    LineAddress
    OutdoorCombinationUnit
    OutdoorLineName
    DemandSettingStart
End Enum
