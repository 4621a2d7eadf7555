Imports System.Linq
Imports System.Net
Imports System.Net.Sockets

Namespace Connects


  Public Class MulticastSearcher
    Inherits DeviceSearcher


#Region "Fields"

    Private Const Multicast As String = "224.0.0.1"

#End Region


#Region "Methods"


    Public Overrides Function Execute() As DeviceAddress

      Dim result As DeviceAddress = Nothing


      Dim client As New UdpClient()
      Dim mulitcastAddress As IPAddress = IPAddress.Parse(Multicast)

      Try

        ' The listener holds RemotePort and joins the group for the duration of the call; the
        ' reply is read from client.
        Using listener As New UdpClient(New IPEndPoint(IPAddress.Any, RemotePort))
          client.JoinMulticastGroup(mulitcastAddress)
          client.MulticastLoopback = True
          listener.JoinMulticastGroup(IPAddress.Parse(Multicast))

          client.Send(Data, Data.Length, New IPEndPoint(IPAddress.Parse(Multicast), RemotePort))
          Dim remote As New IPEndPoint(IPAddress.Any, 0)

          client.Client.ReceiveTimeout = 10000

          Try
            Dim bytes As Byte() = client.Receive(remote)

            If bytes.Length = ReceiveLength Then
              result = New DeviceAddress(bytes)
              ' Returning from inside the Try still runs the Finally, so the group is dropped and
              ' the client closed on every path.
              Return result
            End If

          Catch ex As SocketException
            'Nothing to do.
          End Try
        End Using

      Finally
        client.DropMulticastGroup(mulitcastAddress)
        client.Close()

      End Try

      Return Nothing

    End Function


#End Region


  End Class


End Namespace
