Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' One settings file of the setting tool: the whole configuration of one system, written and
    ''' read with XmlSerializer. The parameterless constructor leaves every list empty so that
    ''' reading a file does not add to defaults; New(systemType) builds a new system's defaults.
    ''' </summary>
    <XmlRoot("Settings")>
    Public Class Settings

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A new settings of the given system type with its defaults.
        ''' </summary>
        Public Sub New(ByVal systemType As SystemTypes)
            Me.SystemType = systemType
            Me.ControllerSetting = New ServerSetting(0, systemType)
            Me.CompliantSetting = New ServerSetting(0, systemType)
            Me.ControllerBuildInSetting = New ControllerBuildInSetting(systemType)
            Me.LevelSetting = New LevelSetting(systemType = SystemTypes.Web)
            Me.ZoneSetting.Name = String.Empty
        End Sub

#Region "System"
        <XmlAttribute()>
        Public Property SystemType As SystemTypes = SystemTypes.UnKnown

        <XmlAttribute()>
        Public Property ServerType As ServerTypes = ServerTypes.Undefined

        <XmlAttribute()>
        Public Property SystemModelNo As Integer

        Public Property CountryType As CountryTypes = CountryTypes.Unknown

        Public Property Frequency As Integer = 50

        Public Property Customer As String = String.Empty

        ''' <summary>Program name and version that wrote the file (set on save).</summary>
        Public Property ProductName As String = String.Empty

        ''' <summary>Free text describing the settings file.</summary>
        Public Property Outline As String = String.Empty

        Public Property SystemSetting As New SystemSetting
#End Region

#Region "Zones and units"
        ''' <summary>Root of the zone tree; its descendants are zones and indoor units.</summary>
        Public Property ZoneSetting As New ZoneComposite

        Public Property ZoneNameSetting As New ZoneNameSetting

        Public Property LevelSetting As New LevelSetting

        Public Property OutdoorSettings As New OutdoorSettingCollection

        Public Property DemandCollection As New DemandCollection
#End Region

#Region "Servers and interfaces"
        Public Property ServerSettings As New ServerSettingCollection

        Public Property IntelligentServerSettings As New ServerSettingCollection

        ''' <summary>The gateways in use: servers 1 to the gateway count (rows 1 to 8 of the server sheet).</summary>
        <XmlIgnore()>
        Public ReadOnly Property GatawayServerSettings As ServerSettingCollection
            Get
                Dim gateways As New ServerSettingCollection
                gateways.AddRange(Me.ServerSettings.Skip(1).Take(Me.SystemSetting.GatewayCount))
                Return gateways
            End Get
        End Property

        Public Property ControllerSetting As New ServerSetting

        Public Property CompliantSetting As New ServerSetting

        ''' <summary>The web server: server 0, the first row of the server sheet.</summary>
        <XmlIgnore()>
        Public ReadOnly Property WebServerSetting As ServerSetting
            Get
                Return Me.ServerSettings.FirstOrDefault()
            End Get
        End Property

        ''' <summary>The BACnet server: server 1, the gateway row of the server sheet whose interfaces DEF output writes.</summary>
        <XmlIgnore()>
        Public ReadOnly Property BACnetServerSetting As ServerSetting
            Get
                Return Me.ServerSettings(1)
            End Get
        End Property

        Public Property ControllerBuildInSetting As New ControllerBuildInSetting

        Public Property IOKitSettings As New List(Of IOKitInterface)
#End Region

#Region "Other settings"
        Public Property MailSetting As New MailSetting

        Public Property BACnetSetting As New BACnetSetting

        Public Property ControlCommunicationSetting As New ControlCommunicationSetting

        Public Property OptionSetting As New OptionSetting

        ''' <summary>Free key/value options (e.g. the version that made the file).</summary>
        Public Property Options As New Options
#End Region

#Region "Methods"
        ''' <summary>A deep copy of the whole settings.</summary>
        Public Function Clone() As Settings
            Return DeepClone(Me)
        End Function

        ''' <summary>
        ''' Unique number of one interface channel of a server, as stored in the indoor units'
        ''' channel and capacity numbers: function, server, interface and channel each take their
        ''' own digits (function * 100000 + server * 10000 + interface * 100 + channel + 1).
        ''' </summary>
        Public Function GetInterfaceUniqueNo(ByVal serverNo As Integer, ByVal interfaceNo As Integer, ByVal channelNo As Integer, ByVal func As IFFunctions) As Integer
            Return (CInt(func) + 1) * 100000 + serverNo * 10000 + interfaceNo * 100 + channelNo + 1
        End Function

        ''' <summary>
        ''' Serial number (1-based) of the given channel among all channels of the controller's
        ''' digital I/O, I/O kits and pulse interfaces that have the given function; 0 if the unique
        ''' number names no such channel. A Web system counts every channel in use of the channel's
        ''' kind, as its interface files (INTERFACE_DIO_INPUT.CSV, INTERFACE_PULSE.CSV) number their lines.
        ''' </summary>
        Public Function GetChannelSerialNo(ByVal uniqueNo As Integer, ByVal func As IOFunctions) As Integer
            Dim serial As Integer = 0
            For Each entry As KeyValuePair(Of Integer, Channel) In Me.GetAllChannels(func)
                If entry.Value.IOFunction <> func AndAlso (Me.SystemType <> SystemTypes.Web OrElse entry.Value.IOFunction = IOFunctions.None) Then Continue For
                serial += 1
                If entry.Key = uniqueNo AndAlso entry.Value.IOFunction = func Then Return serial
            Next
            Return 0
        End Function

        ''' <summary>
        ''' All channels with their unique numbers: the servers' digital I/O and pulse interfaces,
        ''' the controller's built-in I/O (one number per board, as the sheets give it) and pulse, then
        ''' the I/O kits. A Web system numbers the channels of its web server, or of its gateways,
        ''' (server * 4 + interface) * 8 + channel + 1, as its sheets do, and gives the interfaces in use
        ''' of the function's kind: pulse for the power meter, digital I/O for the others.
        ''' </summary>
        Private Iterator Function GetAllChannels(ByVal func As IOFunctions) As IEnumerable(Of KeyValuePair(Of Integer, Channel))
            If Me.SystemType = SystemTypes.Web Then
                Dim webServers As New List(Of ServerSetting)(If(Me.SystemSetting.IntegrationServer = Permissions.Disable, Me.ServerSettings.Take(1), Me.GatawayServerSettings))
                For s As Integer = 0 To webServers.Count - 1
                    Dim interfaces As RelayInterface() = If(func = IOFunctions.PowerMeter, webServers(s).PulseInterface.Take(webServers(s).PulseCount), webServers(s).DigitalIOInterface.Take(webServers(s).DigitalIOCount)).ToArray()
                    For i As Integer = 0 To interfaces.Length - 1
                        For c As Integer = 0 To interfaces(i).Channels.Length - 1
                            Yield New KeyValuePair(Of Integer, Channel)((s * 4 + i) * 8 + c + 1, interfaces(i).Channels(c))
                        Next
                    Next
                Next
                Return
            End If
            Dim servers As New List(Of ServerSetting)
            If Me.ControllerSetting IsNot Nothing Then servers.Add(Me.ControllerSetting)
            If Me.CompliantSetting IsNot Nothing Then servers.Add(Me.CompliantSetting)
            servers.AddRange(Me.ServerSettings)
            For Each server As ServerSetting In servers
                For Each item In EnumerateChannels(server.No, server.DigitalIOInterface, IFFunctions.DigitalIO)
                    Yield item
                Next
                For Each item In EnumerateChannels(server.No, server.PulseInterface, IFFunctions.PulseInterface)
                    Yield item
                Next
            Next
            If Me.ControllerBuildInSetting IsNot Nothing Then
                For Each relay As RelayInterface In Me.ControllerBuildInSetting.IOInterface
                    For Each builtIn As Channel In relay.Channels
                        Yield New KeyValuePair(Of Integer, Channel)(Me.GetInterfaceUniqueNo(0, 0, relay.InterfaceNo - 1, IFFunctions.Build_InIO), builtIn)
                    Next
                Next
                For Each item In EnumerateChannels(0, Me.ControllerBuildInSetting.PulseInterface, IFFunctions.ControllerPulseInterface)
                    Yield item
                Next
            End If
            For k As Integer = 0 To Me.IOKitSettings.Count - 1
                Dim kit As IOKitInterface = Me.IOKitSettings(k)
                If kit.Channels Is Nothing Then Continue For
                For l As Integer = 0 To kit.Channels.Length - 1
                    Yield New KeyValuePair(Of Integer, Channel)(Me.GetInterfaceUniqueNo(k, 0, l, IFFunctions.IOKitIoInterface), kit.Channels(l))
                Next
            Next
        End Function

        Private Iterator Function EnumerateChannels(ByVal serverNo As Integer, ByVal interfaces As RelayInterface(), ByVal func As IFFunctions) As IEnumerable(Of KeyValuePair(Of Integer, Channel))
            If interfaces Is Nothing Then Return
            For i As Integer = 0 To interfaces.Length - 1
                If interfaces(i) Is Nothing OrElse interfaces(i).Channels Is Nothing Then Continue For
                For c As Integer = 0 To interfaces(i).Channels.Length - 1
                    Yield New KeyValuePair(Of Integer, Channel)(Me.GetInterfaceUniqueNo(serverNo, i, c, func), interfaces(i).Channels(c))
                Next
            Next
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Free key/value options kept in a settings file.
    ''' </summary>
    Public Class Options
        Inherits List(Of KeyValueEntity)

        ''' <summary>The first entry with the key (case-insensitive), or Nothing.</summary>
        Public Function GetKeyValueEntity(ByVal key As String) As KeyValueEntity
            Return Me.Find(Function(x) String.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Namespace
