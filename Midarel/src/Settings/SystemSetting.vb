Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' System-wide values of a settings file (the system sheet). The system sheet reads and writes
    ''' most of them by the names of SystemSettingRows, so each row name is a property here.
    ''' </summary>
    Public Class SystemSetting

        ''' <summary>Number of contact (address book) lines of the system sheet.</summary>
        Public Const ContactCount As Integer = 10

        ''' <summary>
        ''' Fills Contacts with ContactCount slots that each hold String.Empty, so code that reads a
        ''' contact line on a new setting gets text instead of Nothing.
        ''' </summary>
        Public Sub New()
            ' VB array bounds are upper indexes. ContactCount - 1 = 9 gives indexes 0 to 9, which
            ' is 10 slots, one per row from Contact1 to Contact10.
            Me.Contacts = New String(ContactCount - 1) {}
            For i As Integer = 0 To ContactCount - 1
                ' A new String array starts with Nothing in every slot, and this loop replaces
                ' each one.
                Me.Contacts(i) = String.Empty
            Next
        End Sub

        ''' <summary>Contact lines 1 to 10 (rows Contact1 to Contact10).</summary>
        Public Property Contacts As String()

        ''' <summary>
        ''' The list is created per instance and starts empty, so two SystemSetting objects never
        ''' share readings.
        ''' </summary>
        Public Property MonthlyMeterReadings As New List(Of MonthlyMeterReadingEntity)

        ''' <summary>
        ''' String properties in this class are given String.Empty, so on a new setting they are
        ''' never Nothing.
        ''' </summary>
        Public Property BuildingName As String = String.Empty
        ''' <summary>
        ''' A new setting starts with controller number 1, not 0.
        ''' </summary>
        Public Property ControllerNo As Integer = 1
        ''' <summary>
        ''' Every Permissions property in this class is set to Permissions.Disable at first, so on a
        ''' new setting each of these switches is off until a value is assigned.
        ''' </summary>
        Public Property IntegrationServer As Permissions = Permissions.Disable
        ''' <summary>
        ''' Numeric properties with no initializer, like this one, start at 0.
        ''' </summary>
        Public Property GatewayCount As Integer
        Public Property ControllerBuiltInIO As Permissions = Permissions.Disable
        Public Property IOKitCount As Integer
        Public Property IndoorUnitCount As Integer
        ''' <summary>
        ''' Starts at Date.MinValue instead of a real date. WebRebootTime starts the same way.
        ''' </summary>
        Public Property DailyReport As Date = Date.MinValue
        ''' <summary>
        ''' As a Byte, the value stays within 0 to 255. It starts at 1.
        ''' </summary>
        Public Property MonthlyReport As Byte = 1
        ''' <summary>
        ''' Enum properties with no initializer, such as this one, start at the enum member whose
        ''' value is 0.
        ''' </summary>
        Public Property LinkageLockCentralizedControl As CentralizedControlTypes
        Public Property DateTimeFormat As DateTimeFormats
        Public Property FirstDayOfWeek As FirstDayOfWeeks
        Public Property ScheduleOperationCentralizedControl As CentralizedControlTypes
        Public Property PulseConstants As Permissions = Permissions.Disable
        Public Property EnergyMonitoring As EnergyMonitorings = EnergyMonitorings.None
        Public Property DivideType As DivideTypes
        Public Property ReportByBill As Permissions = Permissions.Disable
        Public Property WholeBuildingDisplayMode As WholeBuildingDisplayModes
        Public Property NumberOfBlockDisplayButtons As Integer
        Public Property NumberOfTenantDisplayButtons As Integer
        Public Property NumberOfAreaDisplayButtons As Integer
        Public Property NumberOfRCGroupIndoorDisplayButtons As Integer
        Public Property ScheduleSettingUnit As ScheduleSettingUnits
        Public Property FilterSignView As Permissions = Permissions.Disable
        Public Property BackLightSaveCount As Integer
        Public Property DisplayLanguage As String = String.Empty
        Public Property CodeFileLanguage As String = String.Empty
        Public Property TemperatureInterval As TemperatureIntervals
        Public Property TemperatureUnit As TemperatureUnits = TemperatureUnits.Celsius
        Public Property TemperatureGraphDisplayMinimum As Integer
        Public Property TemperatureGraphDisplayMaximum As Integer
        Public Property SignalLogic As Permissions = Permissions.Disable
        Public Property ProcessFireAlarm As ProcessFunction
        Public Property ProcessPowerOutage As ProcessFunction
        Public Property ProcessPrivatePowerGeneration As ProcessFunction
        Public Property ProcessSecurity As ProcessFunction
        Public Property ProcessGeneral As ProcessFunction
        Public Property ProcessDemand As ProcessFunction
        Public Property ReturnMethodFireAlarm As ReturnMethod
        Public Property ReturnMethodPowerOutage As ReturnMethod
        Public Property PriorityArrayDetect As Integer
        Public Property EventPriority As Integer = 7
        Public Property TogetherSmartManager As Permissions = Permissions.Disable
        Public Property TogetherTouchController As Permissions = Permissions.Disable
        Public Property TogetherRemoteMonitoring As Permissions = Permissions.Disable
        Public Property TogetherRemoteMonitoringType As TogetherSystemType
        Public Property AllowedSchedule As Permissions = Permissions.Disable
        Public Property AllowedCalendar As Permissions = Permissions.Disable
        Public Property AllowedTrendLogReadRange As Permissions = Permissions.Disable
        Public Property AllowedAccumulator As Permissions = Permissions.Disable
        Public Property AllowedSubscribeCOV As Permissions = Permissions.Disable
        Public Property AllowedCommandFailuerNotice As Permissions = Permissions.Disable
        Public Property DefaultPresentValue As Boolean = True
        Public Property CorrectSummerTime As Integer
        Public Property AssignAllFlapInGroup As Permissions = Permissions.Disable
        Public Property MemoryRefresh As Permissions = Permissions.Disable
        Public Property WebRebootTime As Date = Date.MinValue
        Public Property SwitchStartMode As Integer
        Public Property SwitchCentralAddress As Integer
        Public Property SwitchCommandIndoorConnection As Integer
        Public Property AllowedOutputAlertHistory As Integer
        Public Property EnabledWindVelocity5Speed As Boolean
        Public Property DetailSettingMode As SettingModeType = SettingModeType.Maintenance
        Public Property ConnectionSiteRegion As Integer
        Public Property UsageCloud As Integer
        Public Property AllowedDualSetPointSchedule As Permissions = Permissions.Disable
        Public Property AllowedMiddleEastESMA As Permissions = Permissions.Disable
        Public Property LocalID As String = String.Empty
        Public Property AllowedSummerTime As Permissions = Permissions.Disable

        ' Rows shown only for some system types (see SystemSheets).
        Public Property CountryType As CountryTypes = CountryTypes.Unknown
        Public Property ServerType As ServerTypes = ServerTypes.Undefined
        Public Property AEMSFLDOption As Integer
        Public Property AEMSProjectName As String = String.Empty
        Public Property AEMSSystemName As String = String.Empty
        Public Property AEMSSystemNo As Integer
        Public Property AdjustDay As Integer
        Public Property AdjustTime As Integer
        ''' <summary>
        ''' This Integer value is stored apart from the Permissions property
        ''' AllowedDualSetPointSchedule, so setting one leaves the other unchanged.
        ''' AllowMiddleEastESMA and AllowedMiddleEastESMA are separate in the same way.
        ''' </summary>
        Public Property AllowDualSetPointSchedule As Integer
        Public Property AllowMiddleEastESMA As Integer
        Public Property AutoFunction As Integer
        Public Property AutoMode As Integer
        Public Property ChangeExternalZoneContact As Integer
        Public Property DHCP As Integer
        ''' <summary>
        ''' Network values such as this address, GlobalIP and SubnetMask are held as plain text, and
        ''' nothing in this class checks their form.
        ''' </summary>
        Public Property DefaultGatewayAddress As String = String.Empty
        Public Property DualSetPointConnection As Integer
        Public Property EnergyMonitoringDuringWarmUp As Integer
        Public Property ExternalInterface As Integer
        Public Property ExternalInterfaceConnectedRemote As Integer
        Public Property ExternalLegibleMatchingAddressSetting As Integer
        Public Property GlobalIP As String = String.Empty
        Public Property GraphMainTainanceTemperature As Integer
        Public Property GraphicDisplay As Integer
        Public Property HeatingMode As Integer
        Public Property HotelFunction As Integer
        Public Property IndoorLEVBackupControl As Integer
        Public Property IndoorLEVControl As Integer
        Public Property KPICSV As Integer
        Public Property LonWorksChangeMonitoringData As Integer
        Public Property LonWorksConnectDirectLonw As Integer
        Public Property LonWorksDecimalPoint As Integer
        Public Property LonWorksInputDataSent As Integer
        Public Property MailSenderAddress As String = String.Empty
        Public Property MaximumGroup As Integer
        Public Property MaximumGroupControl As Integer
        Public Property MaximumHotelControl As Integer
        ''' <summary>The indoor unit count under the name of the system sheet row that shows it (the checks compare IndoorUnitCount with the units).</summary>
        <XmlIgnore()>
        Public Property MaximumIndoor As Integer
            Get
                ' The property has no field of its own: the getter returns IndoorUnitCount.
                ' XmlIgnore keeps the count from being written a second time when the object is
                ' serialized.
                Return Me.IndoorUnitCount
            End Get
            Set(ByVal value As Integer)
                ' Writing through this name changes IndoorUnitCount. For example, setting
                ' MaximumIndoor = 64 also makes IndoorUnitCount 64.
                Me.IndoorUnitCount = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike MaximumIndoor, this is a plain stored value with no link to any other property.
        ''' </summary>
        Public Property MaximumOutdoor As Integer
        Public Property NMANotificationDetail As Integer
        Public Property NMANotificationDetail_BACnetToSc As Integer
        Public Property NMAPort As Integer
        Public Property NumberOfFCB As Integer
        Public Property OperationMode As Integer
        Public Property PeakCutCameraRate As Integer
        Public Property PeakCutCameraRateRelation As Integer
        Public Property ProjectName As String = String.Empty
        Public Property SNMP As Integer
        Public Property ServerCoolingDryModeUse As Integer
        Public Property ServerDryMode As Integer
        Public Property SubnetMask As String = String.Empty
        ''' <summary>
        ''' This Integer is separate from the Permissions property AllowedSummerTime, and neither
        ''' one updates the other.
        ''' </summary>
        Public Property SummerTime As Integer
        Public Property SummerTimeEnd As Integer
        Public Property SummerTimeStart As Integer
        Public Property SynchronizeNTPServer As String = String.Empty
        Public Property SystemModel As String = String.Empty
        Public Property SystemVoltage As Integer
        Public Property TimeZone As String = String.Empty
        Public Property Unification As Integer
        Public Property UseTogether As Integer
        Public Property UsingTogetherRemoteMonitoring As Integer

    End Class

    ''' <summary>
    ''' A monthly meter reading day pair of one month.
    ''' </summary>
    Public Class MonthlyMeterReadingEntity
        ''' <summary>
        ''' Each entry of SystemSetting.MonthlyMeterReadings pairs this date with FirstDay and
        ''' SecondDay. When YearMonth is not set, it is Date.MinValue.
        ''' </summary>
        Public Property YearMonth As Date
        ''' <summary>
        ''' As Bytes, both days stay within 0 to 255, and each starts at 0 when not set.
        ''' </summary>
        Public Property FirstDay As Byte
        Public Property SecondDay As Byte
    End Class

End Namespace
