Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' One indoor unit (or other unit registered on the indoor sheet) in the zone tree.
    ''' </summary>
    Public Class IndoorSetting
        Inherits ZoneComponent
        Implements IComparable(Of IndoorSetting)

#Region "Identity"
        ''' <summary>Row number of the unit.</summary>
        Public Property No As Integer

        ''' <summary>Unit number that ParentID values of other units refer to.</summary>
        Public Property ModelID As Integer

        ''' <summary>ModelID of the parent unit of a multi (group) unit; 0 = none, and the unit is a parent (IsParent), as the sheet's parent column sets it.</summary>
        Public Property ParentID As Integer
            Get
                Return _parentID
            End Get
            Set(ByVal value As Integer)
                _parentID = value
                Me.IsParent = (value = 0)
            End Set
        End Property
        Private _parentID As Integer

        Public Property ModelNo As Integer

        Public Property UnitName As String = String.Empty

        Public Property ModelName As String = String.Empty

        Public Property IsMulti As Boolean

        Public Property IsParent As Boolean = True

        ''' <summary>Group type (the program's GroupTypes value).</summary>
        Public Property GroupType As Integer
#End Region

#Region "Model"
        Public Property UnitType As UnitTypes = UnitTypes.none

        Public Property ModelType As ModelTypes = ModelTypes.None

        ''' <summary>Capacity number of the model (IndoorCapacity.No).</summary>
        Public Property CapacityNo As Integer

        Public Property IsCustom As Boolean

        Public Property IsGeneric As Boolean
#End Region

#Region "Connection"
        Public Property Server As Integer

        Public Property InterfaceNo As Integer

        Public Property LineAddress As Integer

        Public Property CentralAddress As Integer

        Public Property LocalSerialNo As Integer

        Public Property OutdoorUnitNo As Integer

        Public Property OutdoorLocalSerialNo As Integer
#End Region

#Region "Names and channels"
        Public Property FloorNo As Integer

        Public Property TenantNo As Integer

        Public Property AreaNo As Integer

        Public Property PowerMeterChannel As Integer

        Public Property DoorLockChannel As Integer

        Public Property FireAlarmChannel As Integer

        Public Property FileWrite As Permissions = Permissions.Enable

        Public Property GeneralPurposeInterfaceIndoor As Double

        Public Property GeneralPurposeInterfaceOutdoor As Double

        Public Property DemandAlarmSetting As New DemandAlarmCollection

        Public Property ControlLink As New ControlIndoorSetting
#End Region

        ''' <summary>A deep copy of the unit.</summary>
        Public Function Clone() As IndoorSetting
            Return DeepClone(Me)
        End Function

        ''' <summary>Orders by server, then the serial number the files write for the unit, then row number.</summary>
        Public Function CompareTo(ByVal other As IndoorSetting) As Integer Implements IComparable(Of IndoorSetting).CompareTo
            If other Is Nothing Then Return 1
            Dim result As Integer = Me.Server.CompareTo(other.Server)
            If result = 0 Then result = Me.LocalSerialNo.CompareTo(other.LocalSerialNo)
            If result = 0 Then result = Me.No.CompareTo(other.No)
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Control link settings of one indoor unit: operation modes and the inputs that act on it.
    ''' </summary>
    Public Class ControlIndoorSetting

        Public Property Mode As New ControlModeEntity

        Public Property FireAlarm As New ControlInputCollection

        Public Property PowerOutage As New ControlInputCollection

        Public Property Security As New ControlInputCollection

        Public Property PrivatePowerGeneration As New ControlInputCollection

        Public Property General As New ControlInputCollection

        Public Property Demand As New ControlInputCollection

        Public Function Clone() As ControlIndoorSetting
            Return DeepClone(Me)
        End Function

    End Class

    ''' <summary>
    ''' Operation modes, fan speeds, ventilation and temperature range allowed for a unit.
    ''' </summary>
    Public Class ControlModeEntity

        Public Property ModeHeat As Boolean
        Public Property ModeCool As Boolean
        Public Property ModeDry As Boolean
        Public Property ModeFan As Boolean
        Public Property ModeAuto As Boolean

        Public Property AirCapacity As Boolean
        Public Property AirCapacityAuto As Boolean
        Public Property AirCapacityHH As Boolean
        Public Property AirCapacityH As Boolean
        Public Property AirCapacityL As Boolean
        Public Property AirCapacityHP As Boolean
        Public Property AirCapacityLP As Boolean
        Public Property AirDirection As Boolean

        Public Property VentilationStatus As Boolean
        Public Property VentilationCapacityH As Boolean
        Public Property VentilationCapacityL As Boolean
        Public Property VentilationCapacityU As Boolean
        Public Property VentilationMode24H As Boolean
        Public Property VentilationModeAuto As Boolean
        Public Property VentilationModeHeat As Boolean
        Public Property VentilationModeNight As Boolean
        Public Property VentilationModeNormal As Boolean

        Public Property TemperatureMIN As Integer
        Public Property TemperatureMAX As Integer

        ''' <summary>True when any ventilation mode is allowed.</summary>
        <XmlIgnore()>
        Public ReadOnly Property HasVentilationMode As Boolean
            Get
                Return Me.VentilationMode24H OrElse Me.VentilationModeAuto OrElse Me.VentilationModeHeat OrElse
                    Me.VentilationModeNight OrElse Me.VentilationModeNormal
            End Get
        End Property

        ''' <summary>True when any ventilation fan speed is allowed.</summary>
        <XmlIgnore()>
        Public ReadOnly Property HasVentilationCapacity As Boolean
            Get
                Return Me.VentilationCapacityH OrElse Me.VentilationCapacityL OrElse Me.VentilationCapacityU
            End Get
        End Property

        Public Function Clone() As ControlModeEntity
            Return DirectCast(Me.MemberwiseClone(), ControlModeEntity)
        End Function

    End Class

    ''' <summary>
    ''' One input (contact channel or control link) that acts on an indoor unit.
    ''' </summary>
    Public Class ControlInputEntity
        Implements IComparable

        Public Property InputType As ControlInputTypes = ControlInputTypes.Contact
        Public Property Level As Integer
        Public Property ServerNo As Integer
        Public Property InterfaceIndexNo As Integer
        ''' <summary>1-based channel number.</summary>
        Public Property ChannelNo As Integer
        Public Property LinkNo As Integer

        Public Function Clone() As ControlInputEntity
            Return DirectCast(Me.MemberwiseClone(), ControlInputEntity)
        End Function

        ''' <summary>True when both name the same input (type, channel or link).</summary>
        Public Function IsSameInput(ByVal other As ControlInputEntity) As Boolean
            If other Is Nothing OrElse other.InputType <> Me.InputType Then Return False
            If Me.InputType = ControlInputTypes.Link OrElse Me.InputType = ControlInputTypes.ControlLink Then
                Return other.LinkNo = Me.LinkNo
            End If
            Return other.ServerNo = Me.ServerNo AndAlso other.InterfaceIndexNo = Me.InterfaceIndexNo AndAlso other.ChannelNo = Me.ChannelNo
        End Function

        ''' <summary>Contact channels before links, each in the order of their channel or link; the same input compares equal.</summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim other As ControlInputEntity = DirectCast(obj, ControlInputEntity)
            If other.InputType <> Me.InputType Then Return Me.InputType.CompareTo(other.InputType)
            If Me.InputType = ControlInputTypes.Link Then Return Me.LinkNo.CompareTo(other.LinkNo)
            Return (Me.ServerNo, Me.InterfaceIndexNo, Me.ChannelNo).CompareTo((other.ServerNo, other.InterfaceIndexNo, other.ChannelNo))
        End Function
    End Class

    Public Class ControlInputCollection
        Inherits List(Of ControlInputEntity)

        ''' <summary>The entry for the same input as the key, or Nothing.</summary>
        Public Function GetEntity(ByVal key As ControlInputEntity) As ControlInputEntity
            Return Me.Find(Function(x) x.IsSameInput(key))
        End Function
    End Class

End Namespace
