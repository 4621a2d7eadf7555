' Row and column indexes of the BACnet settings sheet. BACnetSettingRows numbers 28 rows from 0 to
' 27 without gaps. Each row carries a PSC Framework.Attribute.Value holding the type name
' "Integer" or "Long", or Nothing. Most rows also have a trailing comment giving a matching
' identifier. BACnetSettingColumns gives the three columns of a row, so a cell is addressed by one
' row member and one column member.
Imports PSC

Public Enum BACnetSettingRows
    <Framework.Attribute.Value("Integer")>
    ListeningPort = 0  ' tbListenningPort
    <Framework.Attribute.Value("Integer")>
    BroadcastPort = 1  ' tbBroadcastPort
    <Framework.Attribute.Value(Nothing)>
    CovAddress = 2  ' tbCOVAddress
    <Framework.Attribute.Value("Integer")>
    CovUnicastDNET = 3  ' tbCOVUnicastDNET
    <Framework.Attribute.Value(Nothing)>
    CovUnicastAddress = 4  ' tbCOVUnicastAddress
    <Framework.Attribute.Value(Nothing)>
    DefaultRouter = 5  ' tbDefaultRouter
    <Framework.Attribute.Value(Nothing)>
    DeviceInstanceNumber = 6  ' tbDeviceInstanceNumber
    <Framework.Attribute.Value("Integer")>
    InstanceNumberSetting = 7
    <Framework.Attribute.Value(Nothing)>
    CovTransmissionMethod = 8  ' cbCOVTransmissionMethod
    <Framework.Attribute.Value(Nothing)>
    ConfirmedCovNotification = 9  ' cbConfirmedCOVNotification
    ''' <summary>
    ''' The only row typed "Long"; every other typed row says "Integer".
    ''' </summary>
    <Framework.Attribute.Value("Long")>
    SubscriberProcessID = 10  ' cbSubscriberProcessID
    <Framework.Attribute.Value(Nothing)>
    ErrType = 11  ' tbError_type
    <Framework.Attribute.Value("Integer")>
    LogLevel = 12  ' tbLogLevel
    <Framework.Attribute.Value("Integer")>
    DelLogMonth = 13  ' tbDelLogMonth
    <Framework.Attribute.Value(Nothing)>
    DebugPrint = 14  ' cbDebugPrint
    <Framework.Attribute.Value(Nothing)>
    CalenderRefresh = 15  ' cbCalenderRefresh
    <Framework.Attribute.Value(Nothing)>
    ReadRangeTimeShift = 16  ' cbReadRangeTimeShift
    <Framework.Attribute.Value(Nothing)>
    EnableEntry = 17  ' cbEnableEntry
    <Framework.Attribute.Value(Nothing)>
    EnableLeave = 18  ' cbEnableLeave
    <Framework.Attribute.Value(Nothing)>
    FirstFeedbackValueCopy = 19  ' cbFirstFeedbackValueCopy
    <Framework.Attribute.Value(Nothing)>
    InputPresentValueCopy = 20  ' cbInputPresentValueCopy
    <Framework.Attribute.Value(Nothing)>
    AddReliability = 21  ' cbAddReliability
    <Framework.Attribute.Value("Integer")>
    NotUpdateLimit = 22  ' tbNotUpdateLimit
    <Framework.Attribute.Value("Integer")>
    NotUpdateLimitIO = 23  ' tbNotUpdateLimitIO
    ''' <summary>
    ''' MaxLine and AlarmMaxCount have no trailing identifier, like InstanceNumberSetting, but all
    ''' three are typed "Integer".
    ''' </summary>
    <Framework.Attribute.Value("Integer")>
    MaxLine = 24
    <Framework.Attribute.Value("Integer")>
    AlarmMaxCount = 25
    <Framework.Attribute.Value(Nothing)>
    IndoorCountType = 26   '報知警報による室内機数取得区分
    <Framework.Attribute.Value(Nothing)>
    CommunicationErrorObject = 27   '通信異常オブジェクト
End Enum

Public Enum BACnetSettingColumns
    Item = 0
    Content = 1
    Data = 2
End Enum
