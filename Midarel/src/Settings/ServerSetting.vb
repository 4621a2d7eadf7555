Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' One server (controller, gateway, ...) of the system with its network address and its
    ''' interface boards. The *Count properties say how many of the interface arrays are in use.
    ''' </summary>
    Public Class ServerSetting

        ''' <summary>TCS-net lines of a server.</summary>
        Public Const TcsNetInterfaceCount As Integer = 8
        ''' <summary>Digital I/O boards of a server and their channels.</summary>
        Public Const DigitalIOInterfaceCount As Integer = 4
        ''' <summary>Pulse boards of a server.</summary>
        Public Const PulseInterfaceCount As Integer = 4
        Public Const ChannelsPerInterface As Integer = 8

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A server with the given number and its interface boards, each channel unassigned.
        ''' </summary>
        Public Sub New(ByVal no As Integer, ByVal systemType As SystemTypes)
            Me.No = no
            Me.Name = String.Format("Server{0}", no)
            Me.TcsNetInterface = RelayInterface.CreateArray(TcsNetInterfaceCount, 0)
            Me.DigitalIOInterface = RelayInterface.CreateArray(DigitalIOInterfaceCount, ChannelsPerInterface)
            Me.PulseInterface = RelayInterface.CreateArray(PulseInterfaceCount, ChannelsPerInterface)
            Me.BuiltInIOInterface = RelayInterface.CreateArray(1, ChannelsPerInterface)
        End Sub

        Public Property No As Integer

        Public Property Name As String = String.Empty

        ''' <summary>Name of the master (parent) server shown in messages.</summary>
        Public Property MasterName As String = String.Empty

        Public Property IPAddress As String = String.Empty

        Public Property SubnetMask As String = String.Empty

        Public Property DefaultGateway As String = String.Empty

        Public Property AddressSettingType As SettingMethodType = SettingMethodType.Manual

        Public Property Proxy As String = String.Empty

        Public Property Dns As String = String.Empty

        Public Property TcsNetCount As Integer

        Public Property TcsNetInterface As RelayInterface() = New RelayInterface() {}

        Public Property DigitalIOCount As Integer

        Public Property DigitalIOInterface As RelayInterface() = New RelayInterface() {}

        Public Property PulseCount As Integer

        Public Property PulseInterface As RelayInterface() = New RelayInterface() {}

        Public Property PulseInputInterface As RelayInterface() = New RelayInterface() {}

        Public Property PulseOutputInterface As RelayInterface() = New RelayInterface() {}

        Public Property BuiltInIOInterface As RelayInterface() = New RelayInterface() {}

        ''' <summary>Puts every built-in I/O channel back to unassigned.</summary>
        Public Sub BuiltInIOInterfaceClear()
            For Each relay As RelayInterface In Me.BuiltInIOInterface
                relay.Channels = New RelayInterface(relay.Channels.Length).Channels
            Next
        End Sub

    End Class

    ''' <summary>Servers of a settings file; Length is the number of servers.</summary>
    Public Class ServerSettingCollection
        Inherits List(Of ServerSetting)

        Public ReadOnly Property Length As Integer
            Get
                Return Me.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The I/O and pulse channels built into the controller.
    ''' </summary>
    Public Class ControllerBuildInSetting

        Public Sub New()
        End Sub

        Public Sub New(ByVal systemType As SystemTypes)
            Me.IOInterface = RelayInterface.CreateArray(1, ServerSetting.ChannelsPerInterface)
            Me.PulseInterface = RelayInterface.CreateArray(1, ServerSetting.ChannelsPerInterface)
        End Sub

        Public Property IOInterface As RelayInterface() = New RelayInterface() {}

        Public Property PulseInterface As RelayInterface() = New RelayInterface() {}

    End Class

    ''' <summary>
    ''' An interface board (TCS-net line, digital I/O or pulse board) and its channels.
    ''' </summary>
    <XmlInclude(GetType(IOKitInterface))>
    Public Class RelayInterface

        Public Sub New()
        End Sub

        Public Sub New(ByVal channelCount As Integer)
            Dim list As New List(Of Channel)
            For i As Integer = 0 To channelCount - 1
                list.Add(New Channel())
            Next
            Me.Channels = list.ToArray()
        End Sub

        Public Property InterfaceNo As Integer

        Public Property Channels As Channel() = New Channel() {}

        ''' <summary>The channels that have the given function.</summary>
        Public Function GetChannelList(ByVal func As IOFunctions) As Channel()
            Return Array.FindAll(Me.Channels, Function(x) x.IOFunction = func)
        End Function

        Friend Shared Function CreateArray(ByVal count As Integer, ByVal channelCount As Integer) As RelayInterface()
            Dim list As New List(Of RelayInterface)
            For i As Integer = 0 To count - 1
                list.Add(New RelayInterface(channelCount))
            Next
            Return list.ToArray()
        End Function

    End Class

    ''' <summary>
    ''' An external I/O kit on the network.
    ''' </summary>
    Public Class IOKitInterface
        Inherits RelayInterface

        Public Sub New()
        End Sub

        ''' <summary>A kit with the given number of channels, all with the given signal logic.</summary>
        Public Sub New(ByVal channelCount As Integer, ByVal signalLogic As SignalLogics)
            MyBase.New(channelCount)
            For Each ch As Channel In Me.Channels
                ch.SignalLogic = signalLogic
            Next
        End Sub

        Public Property IPAddress As String = String.Empty

        Public Property SubnetMask As String = String.Empty

        Public Property DefaultGateway As String = String.Empty

        Public Property ChannelCountType As IOKitChannelCountTypes = IOKitChannelCountTypes.Counter16

    End Class

    ''' <summary>
    ''' One channel of an interface board.
    ''' </summary>
    Public Class Channel
        Public Property SerialNo As Integer
        Public Property Name As String = String.Empty
        Public Property DisplayName As String = String.Empty
        Public Property IOFunction As IOFunctions = IOFunctions.None
        Public Property SignalLogic As SignalLogics = SignalLogics.OpenContact
        Public Property GeneralSignal As SignalLogics = SignalLogics.OpenContact
        Public Property PulseConstants As Double
    End Class

End Namespace
