''' <summary>
''' 複合システムのファイル変換処理内での用途を表す列挙体
''' </summary>
''' <remarks></remarks>
<Flags()>
Public Enum ConvertionUses
    None = 0
    Source = 1
    Destination = 2
End Enum

''' <summary>
''' リモコン仕様
''' </summary>
''' <remarks></remarks>
<Flags()>
Public Enum AllowControlModels
    ''' <summary>
    ''' Each value is a distinct power of two, so one Integer can hold any mix of allowed controls,
    ''' for example 3 for OperationMode plus Temperature.
    ''' </summary>
    None = 0
    OperationMode = 1
    Temperature = 2
    AirDirection = 4
    AirCapacitySingle = 8
    AirCapacityMulti = 16
    VentilationStatus = 32
    VentilationCapacity = 64
    VentilationMode = 128
End Enum

''' <summary>
''' Marked Flags but given implicit values 0, 1 and 2, so FTP Or Telnet gives 3.
''' </summary>
<Flags()>
Public Enum ConnectionMethodType
    None
    FTP
    Telnet
End Enum
