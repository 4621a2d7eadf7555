Namespace Entity

    ''' <summary>
    ''' Communication with other controllers (BACnet): partner devices, control objects, link
    ''' signals, priorities and foreign devices.
    ''' </summary>
    Public Class ControlCommunicationSetting

        Public Property Partners As New List(Of ControlPartnerEntity)

        Public Property Objects As New ControlObjectCollection

        Public Property Links As New LinkCollection

        Public Property Priorites As New PrioriteCollection

        Public Property ForeignDevices As New List(Of ControlForeignDeviceEntity)

    End Class

    Public Class ControlPartnerEntity
        Public Property No As Integer
        Public Property IPAddress As String = String.Empty
    End Class

    Public Class ControlForeignDeviceEntity
        Public Property No As Integer
        Public Property IPAddress As String = String.Empty
        Public Property SubnetMask As String = String.Empty
        Public Property PortNo As Integer
        ''' <summary>Registration interval in seconds.</summary>
        Public Property TransmissionInterval As Integer
    End Class

#Region "Control objects"
    Public Class ControlObjectCollection
        Inherits List(Of ControlObjectEntity)
    End Class

    ''' <summary>
    ''' One BACnet control object with its event and COV settings. Objects order by their object (the object sheet
    ''' sorts and searches the list, a row block per object).
    ''' </summary>
    Public Class ControlObjectEntity
        Implements IComparable

        Public Property Objects As ControlObjects
        Public Property ObjectType As ControlObjectTypes
        Public Property Events As New ControlObjectEventEntity
        Public Property EventState As New ControlObjectEventEntity
        Public Property StatusFlags As New ControlObjectStatusEntity
        Public Property LimitEnable As New ControlObjectLimitEntity
        Public Property EventPriority As Integer
        ''' <summary>Event judge time in seconds.</summary>
        Public Property EventJudgeTime As Integer
        Public Property CovOnOff As Permissions = Permissions.Enable

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return Me.Objects.CompareTo(DirectCast(obj, ControlObjectEntity).Objects)
        End Function
    End Class

    ''' <summary>Event kinds (event enable or event state) of a control object.</summary>
    Public Class ControlObjectEventEntity
        Public Property NORMAL As Boolean
        Public Property OFFNORMAL As Boolean
        Public Property FAULT As Boolean
    End Class

    Public Class ControlObjectStatusEntity
        Public Property INALARM As Boolean
        Public Property FAULT As Boolean
    End Class

    Public Class ControlObjectLimitEntity
        Public Property lowLimitEnable As Boolean
        Public Property highLimitEnable As Boolean
    End Class
#End Region

#Region "Links and priorities"
    ''' <summary>
    ''' One signal received from a partner controller (BACnet object of another device). Links
    ''' order by their number (the BACnet file manager sorts the links it writes).
    ''' </summary>
    Public Class ControlLinkEntity
        Implements IComparable

        Public Property No As Integer
        Public Property ServerNo As Integer
        Public Property IOFunction As IOFunctions = IOFunctions.None
        Public Property SignalNo As Integer
        Public Property DeviceObjectNo As Integer
        Public Property IPAddress As String = String.Empty
        Public Property PortNo As Integer
        Public Property SignalName As String = String.Empty
        Public Property ObjectType As ControlObjectTypes
        Public Property ObjectNo As Integer
        Public Property SignalLogic As SignalLogics = SignalLogics.On
        Public Property GeneralSignal As SignalLogics = SignalLogics.On

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return Me.No.CompareTo(DirectCast(obj, ControlLinkEntity).No)
        End Function
    End Class

    Public Class LinkCollection
        Inherits List(Of ControlLinkEntity)

        ''' <summary>The link with the key's number, or Nothing.</summary>
        Public Function GetEntity(ByVal key As ControlLinkEntity) As ControlLinkEntity
            Return Me.Find(Function(x) x.No = key.No)
        End Function
    End Class

    Public Class ControlPriorityEntity
        Public Property Objects As ControlPriorityObjects
        ''' <summary>BACnet command priority.</summary>
        Public Property Priority As Integer
    End Class

    Public Class PrioriteCollection
        Inherits List(Of ControlPriorityEntity)

        ''' <summary>The priority entry of the key's object, or Nothing.</summary>
        Public Function GetEntity(ByVal key As ControlPriorityEntity) As ControlPriorityEntity
            Return Me.Find(Function(x) x.Objects = key.Objects)
        End Function
    End Class
#End Region

End Namespace
