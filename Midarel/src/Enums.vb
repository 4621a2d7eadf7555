' The product's shared enums. Member names are written to settings and data files (ToString, [Enum].Parse, XML attributes), so they keep the spelling the code uses.

Public Enum SystemTypes
    brk_ocs_server
    tph_Linux_server
    chl_Linux_server
    chl_Linux_client
    WifiController
    WifiHost
    DynamicMapCreate
    DynamicMapCreateCompact
    DynamicMapServer
    DynamicMapServerCompact
    SiS
    EMS
    FCU_MULTI
    KEYMODUL_HC
    CompliantLocal
    CompliantMultiRemote
    CompliantOutdoorRemote
    Compliant485Steel
    BACnetLocal
    BACnetMultiRemote
    SmartFacilityⅡDsp
    Compliant4U
    Compliant36
    CheckSheet36
    CheckSheetPAC
    PAC_IF
    USB_IF
    HC06
    Ontime
    CompliantModel
    SmartWeb
    KNX
    P1P2
    EnOcean
    CSM
    CSML
    Simple
    Simplel
    MultiRemote70
    Touch15
    C_WHS
    C_WMS
    C_WLS
    C_WGS
    CompliantSimple
    CompliantAdvance
    CompliantStandard
    CompliantFlat
    IntegrationServer
    NewVersion
    CypressExpressII
    Compliant_Windows
    Compliant_Linux
    Compliant_BACnet
    Compliant_ModBus
    SiteRemote
    Tsc1
    Tsc2
    Cm1
    Cm2
    Cm3
    Cm4
    Wifi
    MultiNormal
    MultiLtnc
    Multi2Pipe5Cr
    TCTc
    MultiMulti
    MultiCmb
    MultiHp
    MultiHr
    BacnetSys
    MultiremoteSys
    TypeABL
    S50000TUE
    S8000TUE
    DT868
    ITZ
    Compliant
    ActiveControl2
    Unicenter
    Trigen
    V2ActiveControl2
    Harris
    V2Unicenter
    Siserver
    DigitalControl
    SystemB
    log_ocs_server
    cmd_ocs_server
    tfm_Linux_server
    tfm_Linux_client
    UnKnown
    Amtc
    all
    B
    BACIF
    SFCDefault
    PC
    CLE
    BasicSettingServer
    WebConfig
    CameraSetting
    GroupB
    AE200
    GROUPSYSTEM_EX
    GROUPSYSTEM_EX_U
    CITY_MULTI_VPN
    SERIESTYPE
    AHU
    SkyEye
    CentralControllerBasic
    RemoteControllerCascadeMaster
    WebBased
    Controller
    MultiConDefault
    InterConEx
    ConveniConSuper
    ConveniConSuperCity
    ConveniConSuperHP
    ConveniConBuilding
    UnregisteredSystem
    BACnet
    CloudWebCarrier
    IncreasedUnitControl
    SystemH
    Undefined
    WifiServer
    WifiCamera
    WifiPcServer
    MultiLocal
    DualLocal
    ConventionalMonoBlock
    ConventionalLocal
    ConventionalMini
    ConventionalLyt
    MultiRemote
    WifiControl
    Web
    ChillerRemote
    IntelligentTouchManager
    TouchScreen4point0
    TouchScreen
    CmbLite
    Wagon
    Professional
    Standard
    GC_System
    TORTENIX_System
    IG
    CSC
    Touch10
    SmartWebBMS
    IntelligentTouchController
    IntelligentTouch
    WebBased_ControlSystem
    BACnetDriver
    TypeBACnet
    TypeANU
    TypeANT
    TypeABM
    TypeADH
    TypeAJDH
    TypeIM_BACnet
    TypeIM
    TypeACPDOL
    TypeSPP
    MultiSET
    MultiHotelSET
    FCU
    MultiPackage
    TemperatureSetting
    OutdoorInformation
    WaterTemperature
    SUTEC7
    None
    AMTC_ELECTRICAL_DEVICE
    CHILLER
    CHILLER_OWS
    ACT3
    AM3
    AE50
    A_controlServerBasic
    A_controlServerLite
    AiController
    Aircon
    BACnetCompliant
    BACnetIP
    BACnetMSTP
    BMS
    CITY_MULTI
    CM
    CONTEC
    CenterSystem
    CentralController
    CentralControllerLite
    CentralControllerStandard
    ComlyController
    CompliantFirstClass
    CompliantK1
    CompliantK2
    CompliantK3
    CompliantLarge
    CompliantMaster
    CompliantMiddle
    CompliantProfessionalMultiUnit
    CompliantProfessionalNB
    CompliantSmall
    CompliantStandardType
    E2
    EGW
    ESS
    EWEB
    EcoRj
    EcoSolution
    Elev
    FamilyAir
    FamilyEco
    FamilyMini
    FamilyMuls
    FamilySmulti
    GroupBasedModels
    H_LINK
    HoneyWellController
    HotWaterSupplyIndoor
    HotWaterSupplyOutdoor
    IPDU
    Intelligent
    JcmController
    LargeLocalSystemController
    LocalSystemControllerClass1
    LocalSystemControllerClass1_Module
    Luna
    [ME]
    MEBACnet
    MEBACnet_J
    ME_J
    Multi
    MultiS1000
    MultiS2
    RegionalModels
    SEPARATETYPE
    SEPARATETYPE_U
    SERIESTYPE_U
    SeasideVastConstruction
    Siemens
    SimultaneousCoolingAndHeatingModels
    SmallLocalSystemController
    SmartMulti
    System1
    System1mini
    System2
    SystemD
    SystemDII
    SystemDIII
    SystemDIV
    TCC
    TCCM
    TouchScreen_Old
    TrunkSystemController
    TrunkSystemController_Moudle
    VRF_only
    VrfController
    Weather
    WirelessAP
    XMPTRM
    ZEM
    ZMU
    ZoneController
    iTC
    DisplaySystemVer2
    DisplaySystem
    InformationSystem
    ' -1: no system type (CType(-1, SystemTypes) in the code; the default of SheetSetting.SystemType and
    ' CorrespondenceModel.SystemType, which XmlSerializer can only take when a member has that value).
    Unspecified = -1
End Enum

Public Enum ServerTypes
    Undefined
    Standalone
    bac_ess_bact
    bac_ess_mmsgw
    bac_ess_web
    Vnet
    BacNetServerLite
    BACnetServer
    BACnetEX
    ECO_BACnet
    ModbusServer
    JciMetasys4
    ECC
    WhmTouchScreen
    BACnetMultiRemoto
    BACnetProtocolConvertor137
    BACnetProtocolConvertor152
    DL850E1S
    FCU4E1S
    FCUD4E1S
    FCU8E1S
    VAM10E1S
    FCU2E1S
    FCU2E
    DLC2500
    MiniSFC4
    Mini_VRF
    Double_VRF
    S34
    S11
    BacSingleAirCon
    TouchScreenShort
    TouchScreen1
    BACnetBACnetHow2
    BACnetBgs
    BACnetModbus
    BACnetModbusMulti
    BACnetBACnetHow1
    BACnetLonWorks
    TCCIF_BACnet
    Compliant_WEB
    Compliant_BACnet_SELECT
    Compliant_BACnet_SELECT_JAPAN
    Windows
    Unicenter
    Siserver
    V2ActiveControl2
    V2Unicenter
    ActiveControl2
    None
    AAC_ReplaceTCP
    MMS_GW
    ROUTER
    MainServer
    N650
    TZ4CM3
    DgbInner
    TZ4CAM
    TZ3CAM
    VPN
    Intelli_500BX
    BACnet
    Modbus
    CBC
    ModbusGateway
    CM
    Jcm
    L2
    Common
    Wifi
    DynamicMap
    DynamicMapCompact
    SiS
    Inno
    ALL
    BacNetInterWorksServer
    ModbusInterWorksServer
    CT
    Intelligent
    DaikinAC
    RoomPac
    TCS
    PCS
    AirServer
    LocalServer
    Compliant_BACnet_JAPAN
    Compliant_BACnet_GC
    Compliant_BACnet_USA
    Corresponding_BACnet_GC
    Corresponding_BACnet_SELECT
    BACnet_OWS
    Cyber_Router
    A
    CM3F
    CMSA
    CMTB
    CMUA
    G_BACnet
    L3
    M_BACnet
    S_BACnet
    TypeA
    WebBased
    WebBasedForHappyParking
    WebBased_Option
    WirelessAP_2
    ZEB
End Enum

Public Enum UnitTypes
    CtGb = &H10000
    none
    SMMS_i
    MINI_SMMS
    SHRM
    SMMS
    IDUMCRC1
    PACK
    DI
    NullType
    Empty
    D7SeriesOutdoor
    Unknown
    GR
    ' The outdoor unit kinds are bit flags worth what their names say: the outdoor model dialog and
    ' the equipment lookups combine and test them bitwise (None_UNIT0 is none of them).
    None_UNIT0 = 0
    Unit01_MiniSMMS = 1
    Unit02_SMMS = 2
    Unit04_SHRM = 4
    Unit16_SMMS_i = 16
    Unit128 = 128
    UNIT512_SHRM_i = 512
    UNIT1024_SMMS_e = 1024
    UNIT2048_SHRM_e = 2048
End Enum

Public Enum ModelTypes
    WHM_R410A_econo_i
    Outdoor
    CP
    PACBLP
    None
    NullType
    RDA
    PairPlan
    Empty
    EnergyMonitoring
    ModelNone
    EnergyMonitoring3
    Unknown
    Generic
    GeneralPurpose
    HeatExchange
    ArithmeticResistance
    Dio
    FSU_PACKAIR
    Ventilation_Corresponding_BACnet_SELECT_FUSION
    PACBLC
    TYPE_11060018_TCCB
    TYPE_99012000_TCC_LINK_GENERIC_INDOOR_MODEL
    TYPE_99012001_PACKAGED_AIR_CONDITIONER
End Enum

Public Enum CountryTypes
    EU
    Europe
    ASEAN
    MiddleEast
    TAIWAN
    Unknown
    China
    USA
    US
    Korea
    Japan
    N
    INDIA
    JP
    JPN
    Chinese
    ControllerBuildIn
    CN
End Enum

Public Enum ProcessTypes
    Upload
    UploadAdjustment
    UploadAdditional
    UploadAddOn
End Enum

Public Enum TemperatureUnits
    Fahrenheit
    CelsiusKansaiElectronic
    ExcludingWbcCelsius
    Celsius
    Automatic
End Enum

''' <summary>
''' The function of an I/O channel. The code names one function differently from file to file (the
''' sheets, the file managers, the control links): those names share one value, as the same
''' SourceType keyword, sheet column or control link kind ties them (door lock, fire alarm, power
''' meter, demand, the failure line tscfailt, the link kinds, no function). The other values stay as
''' they were, since the sheet layouts store them; the names that join another follow, so that a
''' saved file names each value by its first name.
''' </summary>
Public Enum IOFunctions
    FaultSignalOutput = 0
    RemoteCtrlOrStatusMonitoring = 1
    OnOffPulse = 2
    PulseOut = 3
    Status = 4
    DigitalInput = 8
    Demand = 9
    FireAlarm = 13
    PowerMeter = 16
    None = 17
    Unuse = 18
    Echo = 19
    FilterTerm = 23
    PrivatePowerGeneration = 30
    PowerOutage = 32
    Security = 33
    General = 34
    PowerMeterChannel = 35
    ElectricLock = 37
    DIO = 41
    FaultInputOutput = 44
    NewControlSwitch = 45
    NotUsed = 46
    NotifyALM = 47
    RemoteControl = 48
    Reserve = 49
    Alarm = FilterTerm
    DemandControl = Demand
    Pulse = PowerMeter
    ElectricPowerMeter = PowerMeter
    AutoLockInput = ElectricLock
    FireAlarmInput = FireAlarm
    ElectricEnergy = PowerMeter
    DoorLock = ElectricLock
    Pluse = PowerMeter
    Door = ElectricLock
    Fire = FireAlarm
    PulseMeter = PowerMeter
    DemandNo = Demand
    Null = None
    DemandOutput = Demand
    ElectricalBreakdown = PowerOutage
    MonitoringPanel = Security
    Passage = General
    ControlDemand = Demand
    Lock = ElectricLock
    Alrm = FireAlarm
    Pls = PowerMeter
    IndoorPowerMeter = PowerMeter
    [Nothing] = None
End Enum

Public Enum EnergyMonitorings
    Supported
    None
    Yes
    Unavailable
End Enum

''' <summary>
''' Whether a function may be used. The code names "enabled" Enable, Enieble, Available, Granted
''' and Writeable, and "disabled" Disable, Denied, Inaccessible and Forbidden (the indoor and outdoor
''' sheets' name for a disabled integration server): those names share one value. The other
''' values stay as they were, since the sheet layouts store them.
''' </summary>
Public Enum Permissions
    OFF = 0
    Inaccessible = Disable
    Forbidden = Disable
    Enieble = Enable
    Gatway = 4
    Web = 5
    Compliant = 6
    Allow = 7
    Permitted = 8
    Available = Enable
    None = 10
    Use = 11
    Granted = Enable
    Denied = Disable
    Enable = 14
    Disable = 15
    Writeable = Enable
    Free = 17
    Valid = 18
    Accessible = 19
    Permit = 20
    [Optional] = 21
    Disabled = 22
    Invalid = 23
    Monitoring = 24
End Enum

Public Enum IndoorCountTypes
    Normal
    PerFamily
    MultiControl
    Type2
    ServerSetValue
    Polygonal
    ZoneCheck
End Enum

''' <summary>
''' The job a ServerEntity is run for. The value is the script number: CommandManager.Execute runs
''' the device script whose Operation is this value, and MidarelIT's ProgressDialog takes 3 for Upgrade.
''' </summary>
''' <summary>
''' The jobs of MidarelIT. Each value is the index of the job's script and follows Midarel.IT's
''' Operation list (Initialize, Setting, Truncate, Update, Backup, Restore, Download,
''' DownloadSpecificFile); the progress dialog takes 3 as the upgrade.
''' </summary>
Public Enum OperationTypes
    SystemInitialize = 0
    SettingInitialize = 1
    SettingDelete = 2
    Upgrade = 3
    FullBackup = 4
    Restore = 5
    Download = 6
    SearchObjectLogDownload = 7
End Enum

Public Enum SettingModeType
    Maintenance
    Expert
    SELF
    Auto
    Manual
End Enum

''' <summary>
''' The kind of interface in a channel's unique number (Settings.GetInterfaceUniqueNo). The sheets,
''' the checks, the imports and the file managers name one kind differently: the digital I/O boards
''' of a server, the controller's built-in I/O, the I/O kits and the pulse boards each share one
''' value, so that a unit's stored channel number names the same channel everywhere.
''' </summary>
Public Enum IFFunctions
    Dio = DigitalIO
    DigitalIoInterface = Build_InIO
    IOKitIoInterface = 2
    ControllerIoInterface = DigitalIO
    ControllerPulseInterface = PulseInterface
    DigitalIO = 5
    PulseInput = PulseInterface
    PulseInterface = 7
    ContactInputFunction = DigitalIO
    BuiltInContactInput = Build_InIO
    PluseCount = PulseInterface
    Controller = Build_InIO
    IOKit = IOKitIoInterface
    IODevice = DigitalIO
    Pulse = PulseInterface
    Relay = 15
    TouchScreen = Build_InIO
    Indoor = IOKitIoInterface
    IoGroup = DigitalIO
    DigitaalIO = DigitalIO
    Build_InIO = 20
    Ext_dedicatedIO = IOKitIoInterface
    Pulse3Intput = PulseInterface
    Power = PulseInterface
End Enum

Public Enum FormatAreas
    [Format]
    Header
    Item
    Shot
    VersionFormat
    VersionValue
    FooterShot
    Body
    Content
    FormatStartColumn
    DeviceSpec
    Footer
    DirFile
    [Optional]
    Details
    DetailItems
    Title
    Master
    Calc
    Column
    Detail
    物件Body
    データ
    OBJECT_AREA
    FORMAT_AREA
    SOURCE_AREA
    LABEL_AREA
    HeaderLine
    ConvertSource
    BodyColumns
    Version
    TopLine1
    Line
    BottomLine
    FilePath
    OutputStart
    OutputEnd
    SourceFile
    Columns
    Source
    Extension
    Header1
    Detail1
    Detail2
    Detail3
    Footer1
End Enum

Public Enum CustomTypes
    SPE_SDI
    SME_DI
    None
End Enum

Public Enum CustomCombinations
    None
End Enum

Public Enum TallyClassifications
    Ignore
    None
End Enum

Public Enum InterfaceNos
    None
End Enum

Public Enum SettingMethodType
    Manual
    [Static]
End Enum

Public Enum ControlObjects
    <Value(ControlObjectTypes.AI)> AI_05
    <Value(ControlObjectTypes.AI)> AI_06
    <Value(ControlObjectTypes.AO)> AO_05
    <Value(ControlObjectTypes.AO)> AO_06
    <Value(ControlObjectTypes.AI)> AI_07
    <Value(ControlObjectTypes.AO)> AO_07
    <Value(ControlObjectTypes.AO)> AO_08
    <Value(ControlObjectTypes.CoolingOrHeating)> MI_03
    <Value(ControlObjectTypes.CoolingOrHeating)> MI_04
    <Value(ControlObjectTypes.CoolingOrHeating)> MO_03
    <Value(ControlObjectTypes.CoolingOrHeating)> MO_04
    <Value(ControlObjectTypes.CoolingOrHeating)> EnergyControl
    <Value(ControlObjectTypes.CoolingOrHeating)> CoolHeatModeSwitch
    <Value(ControlObjectTypes.CoolingOrHeating)> CoolingControl
    <Value(ControlObjectTypes.CoolingOrHeating)> HeatingControl
    <Value(ControlObjectTypes.CoolingOrHeating)> RemoteControl
    <Value(ControlObjectTypes.CoolingOrHeating)> CoolHeatCommon_HeatingControl
    <Value(ControlObjectTypes.CoolingOrHeating)> TemperatureRange
    <Value(ControlObjectTypes.CoolingOrHeating)> HumidityRange
    <Value(ControlObjectTypes.CoolingOrHeating)> CoolHeatCommon_SetpointAdjustment
    <Value(ControlObjectTypes.CoolingOrHeating)> LeaveLatency
    <Value(ControlObjectTypes.CoolingOrHeating)> ReturnLatency
    <Value(ControlObjectTypes.CoolingOrHeating)> ElectricityPriceRange
    <Value(ControlObjectTypes.CoolingOrHeating)> CalendarWarningRange
    <Value(ControlObjectTypes.CoolingOrHeating)> HighLowLimitEnable
    <Value(ControlObjectTypes.CoolingOrHeating)> TemperatureControlRange
    <Value(ControlObjectTypes.CoolingOrHeating)> HumidifierControlRange
    <Value(ControlObjectTypes.CoolingOrHeating)> VentilationMode
    <Value(ControlObjectTypes.CoolingOrHeating)> VentilationStatus
    <Value(ControlObjectTypes.CoolingOrHeating)> VentilationCapacity
    <Value(ControlObjectTypes.CoolingOrHeating)> VentilationCapacityStatus
    <Value(ControlObjectTypes.CoolingOrHeating)> AccumulatedTimeFilterTime
    <Value(ControlObjectTypes.CoolingOrHeating)> CentralizedLockVMode
End Enum

Public Enum ReturnMethod
    Apply
End Enum

Public Enum IOKitChannelCountTypes
    Counter16
    HAVE_DI
    HAVE_NO_DI
End Enum

''' <summary>
''' The input of a control link setting of a unit: a contact channel (Contact, Digital, IO) or a
''' control link (Link, ControlLink); the names of one input share one value.
''' </summary>
Public Enum ControlInputTypes
    Contact = 0
    Digital = Contact
    Link = 2
    ControlLink = Link
    IO = Contact
End Enum

Public Enum SignalLogics
    OpenContact
    [On]
    ContactB
    ContactA
End Enum

Public Enum ControlObjectTypes
    AI
    AO
    CoolingOrHeating
End Enum

Public Enum ControlPriorityObjects
    TemperatureController
    ThermostatController
    SchedulerController
    RemoteController
    ThermostatErrorStatus
    CommandStatus
    SchedulerApplyStatus
    PeakcontrolForceContact
    PlanRunning
End Enum

Public Enum ListDisplays
    Displayed
    None
End Enum

Public Enum SendAuthenticationMethod
    None
    PopBeforeSmtp
    SmtpAuth
End Enum

Public Enum PopAuthenticationMethod
    Pop
    Apop
End Enum

Public Enum SmtpAuthenticationMethod
    None
End Enum

Public Enum TemperatureIntervals
    Ten
    Celsius
End Enum

Public Enum ObjectTypes
    File
End Enum

Public Enum IndoorModels
    CT1
    CT202
    CT41
    GmLw
    Otherwise
End Enum

Public Enum ServerType
    Compliant
End Enum

Public Enum OutdoorModels
    WtSw
    AtSw
    WtGUV
    Modbus
    GmLw
    StlwMelcon
    DxSD
End Enum

Public Enum DivideTypes
    ROW
End Enum

Public Enum IndoorGroupTypes
    ControlJunction
    ZoneControl
    FloorGroup
End Enum

Public Enum FirstDayOfWeeks
    MONDAY
End Enum

Public Enum DateTimeFormats
    MMDDYY
End Enum

Public Enum CovSendAddressTypes
    Broadcast
End Enum

Public Enum StartModeTypes
    Maintenance
End Enum

Public Enum DeviceInstanceNumberTypes
    CountryType
    Editable
End Enum

Public Enum CovTransmissionMethodTypes
    Broadcast
End Enum
