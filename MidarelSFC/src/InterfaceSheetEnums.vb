Public Enum InterfaceAddressColumns
    InterfaceNo = 0 ' (受信)室内I/F No
End Enum

''' <summary>
''' IOFunction is column 0 in the digital, pulse and built-in IO enums alike. The columns after
''' it differ between them.
''' </summary>
Public Enum InterfaceDigitalIOColumns
    IOFunction = 0  ' IO機能選択
    SignalLogical ' 信号論理
    GeneralSignal ' 共通信号選択
End Enum

Public Enum InterfacePulseColumns
    IOFunction = 0  ' IO機能選択
    PulseConstants ' パルス定数
    DisplayName
    PowerMeterIoNo
End Enum

Public Enum InterfaceBuiltInIOColumns
    IOFunction = 0  ' IO機能選択
    SignalLogical  ' 信号論理
End Enum

Public Enum IOKitSettingColumns
    ChannelCount = 0 'チャンネル返還数
End Enum
