''' <summary>
''' 定数定義
''' </summary>
''' <remarks>Column positions of the interface and outdoor sheets as the settings editor names
''' them; the positions are those of the sheets' column enums.</remarks>
Public NotInheritable Class SystemConst

    Private Sub New()
    End Sub

    ''' <summary>
    ''' インターフェース設定シート（デジタルI/O・パルス）の列
    ''' </summary>
    ''' <remarks>Both interface sheets have IOFunction in column 0; the digital I/O sheet then has
    ''' the signal logic and the common signal, the pulse sheet the pulse constant, the comment and
    ''' the serial (power meter) number.</remarks>
    Public Enum InterfaceSettingColumns
        IOFunction = InterfaceDigitalIOColumns.IOFunction
        InOutSignal = InterfaceDigitalIOColumns.SignalLogical
        InOutGeneral = InterfaceDigitalIOColumns.GeneralSignal
        PulseConstants = InterfacePulseColumns.PulseConstants
        DisplayName = InterfacePulseColumns.DisplayName
        SerialNo = InterfacePulseColumns.PowerMeterIoNo
    End Enum

    ''' <summary>
    ''' 室外機設定シートの列
    ''' </summary>
    Public Enum OutdoorColumns
        Address = OutdoorSettingColumns.LineAddress
        ModelName = OutdoorSettingColumns.ModelName
        Name = OutdoorSettingColumns.UnitName
        ''' <summary>号機 (the outdoor unit's local serial number)</summary>
        OutdoorNo = OutdoorSettingColumns.LocalSerialNo
    End Enum

End Class
