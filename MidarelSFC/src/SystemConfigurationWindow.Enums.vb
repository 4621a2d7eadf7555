Partial Public Class SystemConfigurationWindow

    ''' <summary>
    ''' Message numbers (Message.xml) of the checks in SystemConfigurationWindow.UnitToolbar.vb and
    ''' SystemConfigurationWindow.Generated.vb. The arguments the callers pass fill {0}, {1}...
    ''' </summary>
    Private Enum MessageCodes
        ''' <summary>No more indoor units can be added.</summary>
        E_TENIN_INVALID_COUNT = 282
        ''' <summary>Confirms clearing the numbers of the indoor units of a zone.</summary>
        Q_TENIN_RESET_LED_IP_NO = 201
        ''' <summary>Label of a multi system in the outdoor count messages ("one line").</summary>
        I_01 = 272
        ''' <summary>Label of the other systems in the outdoor count messages ("one interface").</summary>
        I_02 = 273
        ''' <summary>{0} = system label, {1} = the limit.</summary>
        E_SYSYTEMS_OUTDOOR_COUNT = 274
        ''' <summary>{0} = system label, {1} = recommended limit, {2} = first count over it.</summary>
        W_SYSTEMS_OUTDOOR_COUNT = 283
        ''' <summary>A copy stopped at the maximum number of units.</summary>
        I_REGIST_MAX_EXTENTION = 2210
        ''' <summary>Confirms deleting the selected rows.</summary>
        Q_CLEAR = 286
        ''' <summary>{0} = caption of the item with a character that cannot be used.</summary>
        ExclusionCharacter = 208
        ''' <summary>{0} = caption of the item with a character that cannot be used.</summary>
        IncludeIllegalCharacter = 213
        ''' <summary>The word for a server, filled into message 289 ("{0} name").</summary>
        ServerName = 236
        ''' <summary>{0} = the item, {1} = the column caption of an address that is not an IP address.</summary>
        CharaterNumberBoth = 209
        ''' <summary>The word after a row caption in CharaterNumberBoth's item.</summary>
        [String] = 2209
        InvalidIPAddress = 218
        PrivateSegmentAddress = 266
        ''' <summary>{0} = the number of outdoor units allowed.</summary>
        OutdoorCount = 248
        ''' <summary>{0} = the number of outdoor units allowed, custom rows included.</summary>
        AllOutdoorCount = 288
        ''' <summary>{0} = column caption, {1} = row number counted from 1.</summary>
        InputAfterStartCharacter = 214
        ''' <summary>A line address of 0.</summary>
        AddressRange = 229
        MasterNotFound = 284
        ConnectedIndoorUnitNotFound = 293
        MultiIndoorConnectFixedAddress = 297
        ExistsOnlySubIndoor = 244
        DuplicateAddress = 234
        DuplicateLocalSerialNo = 292
    End Enum

    ''' <summary>Message numbers (Message.xml) of the sheet captions set in SystemConfigurationWindow.SheetLayout.vb.</summary>
    Private Enum Messages
        ''' <summary>"{0} name".</summary>
        SystemNameItem = 289
        ''' <summary>"Server".</summary>
        ServerItemName = 236
        ServerLocation = 2201
        SystemName = 2202
        InterfaceAddressKind = 2203
        InterfaceAddressDisplayRoom = 2204
        InterfaceAddressDisplay = 2205
        ConveniConInterface = 2206
        StartAddress = 2207
        MultiConSettingModelAnalogNo = 2208
    End Enum

    ''' <summary>
    ''' Rows and row-header columns of shtServerSetting used by the gateway checks: the first
    ''' gateway (ServerSettings(1)) is on row 1, below the server row 0.
    ''' </summary>
    Private Enum ServerSheetRows
        No = 0
        Name = 1
    End Enum

    ''' <summary>The address columns of shtServerSetting (ServerSettingColumns).</summary>
    Private Enum ServerSheetColumns
        IPAddress = ServerSettingColumns.IPAddress
        SubnetMask = ServerSettingColumns.SubnetMask
        DefaultGateway = ServerSettingColumns.DefaultGateway
    End Enum

    ''' <summary>Columns of the server and outdoor sheets that the checks focus (OutdoorSettingColumns).</summary>
    Private Enum CommonSheetColumns
        No = ServerSettingColumns.Name
        [Interface] = OutdoorSettingColumns.InterfaceNo
        Address = OutdoorSettingColumns.LineAddress
        GroupID = OutdoorSettingColumns.UnitName
    End Enum

    ''' <summary>Rows of the server and outdoor sheets that the checks focus.</summary>
    Private Enum CommonSheetRows
        DataStartRow = 0
        Name = ServerSheetRows.Name
    End Enum

    ''' <summary>Outdoor sheet columns of the capacity (model) and the local serial number.</summary>
    Private Enum OutdoorSheetColumns
        Capacity = OutdoorSettingColumns.ModelName
        SerialNo = OutdoorSettingColumns.LocalSerialNo
    End Enum

    ''' <summary>The outdoor sheet column focused by the outdoor count checks.</summary>
    Private Enum Columns
        UnitNames = OutdoorSettingColumns.UnitName
    End Enum

    ''' <summary>The first data row of the outdoor sheet.</summary>
    Private Enum Rows
        DataStartRow = 0
    End Enum

    ''' <summary>Sheet columns that SystemConfigurationWindow.InterfaceSheetEvents.vb reads under SystemConst.</summary>
    Private NotInheritable Class SystemConst

        ''' <summary>
        ''' Columns of the interface setting sheets: the pulse sheet (IOFunction, PulseConstants,
        ''' DisplayName, SerialNo) and the digital I/O sheet (IOFunction, InOutSignal, InOutGeneral).
        ''' </summary>
        Public Enum InterfaceSettingColumns
            IOFunction = InterfacePulseColumns.IOFunction
            PulseConstants = InterfacePulseColumns.PulseConstants
            DisplayName = InterfacePulseColumns.DisplayName
            SerialNo = 3
            InOutSignal = InterfaceDigitalIOColumns.SignalLogical
            InOutGeneral = InterfaceDigitalIOColumns.GeneralSignal
        End Enum

        ''' <summary>Columns of the outdoor unit sheet (OutdoorSettingColumns).</summary>
        Public Enum OutdoorColumns
            Address = OutdoorSettingColumns.LineAddress
            ModelName = OutdoorSettingColumns.ModelName
            Name = OutdoorSettingColumns.UnitName
            OutdoorNo = OutdoorSettingColumns.ModelNo
        End Enum

    End Class

End Class
