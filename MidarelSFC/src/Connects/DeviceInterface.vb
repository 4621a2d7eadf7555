' Reads one network interface's address, subnet mask and gateway out of a discovery reply buffer,
' choosing the byte block by the given NetworkStandard; DiscoveryResult builds one of these per
' standard from the same buffer.
Imports System.Net
Imports System.Net.Sockets

Namespace Connects


    Public Class DeviceInterface

        Private ReadOnly _standard As NetworkStandard

        Private ReadOnly _address As IPAddress

        Private ReadOnly _subnetMask As IPAddress

        Private ReadOnly _gateway As IPAddress


        Public Sub New(ByVal standard As NetworkStandard, ByVal bytes As Byte())

            _standard = standard

            ' Each block is three consecutive 4-byte values: Ethernet starts at &HE (14), so
            ' address 14-17, mask 18-21, gateway 22-25; WiFi starts at &H28 (40) and ends at byte
            ' 51, so the buffer needs at least 52 bytes.
            Select Case standard
                Case NetworkStandard.Ethernet
                    _address = New IPAddress(BitConverter.ToUInt32(bytes, Constants.EthernetLocation))
                    _subnetMask = New IPAddress(BitConverter.ToUInt32(bytes, Constants.EthernetLocation + 4))
                    _gateway = New IPAddress(BitConverter.ToUInt32(bytes, Constants.EthernetLocation + 8))

                Case NetworkStandard.WiFi
                    _address = New IPAddress(BitConverter.ToUInt32(bytes, Constants.WiFiLocation))
                    _subnetMask = New IPAddress(BitConverter.ToUInt32(bytes, Constants.WiFiLocation + 4))
                    _gateway = New IPAddress(BitConverter.ToUInt32(bytes, Constants.WiFiLocation + 8))

                Case Else
                    ' Undefined, or any other value, has no block and is refused.
                    Throw New NotSupportedException()
            End Select

        End Sub

        Public ReadOnly Property Standard() As NetworkStandard
            Get
                Return _standard
            End Get
        End Property


        Public ReadOnly Property Address() As IPAddress
            Get
                Return _address
            End Get
        End Property


        Public ReadOnly Property SubnetMask() As IPAddress
            Get
                Return _subnetMask
            End Get
        End Property


        Public ReadOnly Property Gateway() As IPAddress
            Get
                Return _gateway
            End Get
        End Property

    End Class

End Namespace
