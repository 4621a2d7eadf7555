' Decodes a fixed-layout reply into a device type string, an address and a port, all read once in
' the constructor and exposed read-only; MacAddress and PrimaryAddress return the same stored
' address.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Connects

    Public Class DeviceAddress

#Region "Fields"

        Private ReadOnly _deviceType As String

        Private ReadOnly _address As IPAddress

        Private ReadOnly _port As Integer

#End Region

        Public Sub New(ByVal bytes As Byte())

            _deviceType = System.Text.Encoding.ASCII.GetString(bytes, 0, 8)
            ' On a little-endian machine, BitConverter and IPAddress together keep bytes 8 to 11
            ' as the four octets in order.
            _address = New IPAddress(BitConverter.ToUInt32(bytes, 8))
            ' The low byte comes first on such a machine: bytes &H50, &H00 give port 80.
            _port = CInt(BitConverter.ToUInt16(bytes, 12))
        End Sub


#Region "Properties"

        Public ReadOnly Property [DeviceType]() As String

            Get
                Return _deviceType
            End Get
        End Property


        Public ReadOnly Property MacAddress() As IPAddress
            Get
                Return _address
            End Get
        End Property


        Public ReadOnly Property Port() As Integer
            Get
                Return _port
            End Get
        End Property


        ''' <summary>
        ''' The address the device answered with (this reply carries one), read like DiscoveryResult.PrimaryAddress.
        ''' </summary>
        Public ReadOnly Property PrimaryAddress() As IPAddress
            Get
                Return _address
            End Get
        End Property

#End Region

    End Class

End Namespace
