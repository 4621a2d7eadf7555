' Splits one discovery reply into Ethernet and WiFi interface settings and an optional model name,
' and picks the address a caller should use.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Connects

    Public Class DiscoveryResult

        Private _ethernet As DeviceInterface

        Private _wifi As DeviceInterface

        Private _modelName As String

        Public Sub New(ByVal buffer As Byte())

            _ethernet = New DeviceInterface(NetworkStandard.Ethernet, buffer)
            _wifi = New DeviceInterface(NetworkStandard.WiFi, buffer)

            ' The name is read only when the reply is exactly 78 + 11 = 89 bytes; any other length
            ' leaves ModelName as Nothing, and trailing spaces are trimmed.
            If buffer.Length = Constants.WholeLength + Constants.ModelNameLength Then
                _modelName = Encoding.ASCII.GetString(buffer, Constants.WholeLength, Constants.ModelNameLength).TrimEnd()
            End If

        End Sub

        Public ReadOnly Property Ethernet() As DeviceInterface
            Get
                Return _ethernet
            End Get
        End Property

        Public ReadOnly Property WiFi() As DeviceInterface
            Get
                Return _wifi
            End Get
        End Property

        Public ReadOnly Property ModelName() As String
            Get
                Return _modelName
            End Get
        End Property

        Public ReadOnly Property PrimaryAddress() As IPAddress
            Get

                If Not Array.TrueForAll(Of Byte)(Ethernet.Address.GetAddressBytes(), Function(b As Byte) b = 0) Then
                    Return Ethernet.Address
                Else
                    Return WiFi.Address
                End If

            End Get
        End Property

    End Class

End Namespace
