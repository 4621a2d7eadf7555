Imports System.Collections.Generic
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Diagnostics

Namespace Connects

  Public Class MulticastMultiSearcher

#Region "Fields"

    Private ReadOnly Multicast As String = "224.0.0.1"

    Private ReadOnly RemotePort As Integer = 31048

    Private ReadOnly Data As Byte() = New Byte() {&HFF, &H10, &H48, &H2, &H0}

    Private ReadOnly DetectingTarget As String = "BMS-IWF0320"

    Private ReadOnly RecieveTime As Integer = 10000

    Private ReadOnly ListenerTimeout As Integer = 3000

#End Region

#Region "Methods"


    Public Function Execute() As String()

      Dim addresses As New List(Of String)()
      ' Bound to the probe's own port, so with loopback the probe may come back; Detect drops it
      ' because its byte 3 differs.
      Dim client As New UdpClient(New IPEndPoint(IPAddress.Any, RemotePort))
      Dim mulitcastAddress As IPAddress = IPAddress.Parse(Multicast)

      Try

        client.JoinMulticastGroup(mulitcastAddress)
        client.MulticastLoopback = True


        client.Send(Data, Data.Length, New IPEndPoint(IPAddress.Parse(Multicast), RemotePort))

        client.Client.ReceiveTimeout = RecieveTime

        ' Only this value applies: each Receive waits at most 3000 ms, and the timeout's
        ' SocketException is caught so the loop goes on.
        client.Client.ReceiveTimeout = ListenerTimeout

        Dim remaining As Long = RecieveTime
        Dim watcher As New Stopwatch()
        watcher.Reset()

        While remaining > 0

          Try
            watcher.Start()
            Dim buffer As Byte() = client.Receive(New IPEndPoint(IPAddress.Any, 0))
            Dim result As String = Detect(buffer)

            If Not String.IsNullOrEmpty(result) Then
              addresses.Add(result)
            End If

          Catch e As SocketException
            'Nothing to do.
          Finally
            ' After replies at 200 and 300 ms and two 3000 ms timeouts, 3500 ms remain, so the
            ' loop can overrun 10000 ms by up to one timeout.
            remaining -= watcher.ElapsedMilliseconds

            watcher.Stop()
            watcher.Reset()
          End Try

        End While

        Dim result1 As New List(Of String)()
        addresses.ForEach(Sub(x)
                            If Not result1.Contains(x) Then
                              result1.Add(x)
                            End If
                          End Sub)

        result1.Sort()
        Execute = result1.ToArray()
      Finally
        client.DropMulticastGroup(mulitcastAddress)

        client.Close()
      End Try

    End Function


    Private Function Detect(ByVal source As Byte()) As String
      If source.Length < Constants.HeaderLength Then
        Return String.Empty
      End If

      If source(0) <> &HFF OrElse source(1) <> &H10 OrElse source(2) <> &H48 OrElse source(3) <> &H12 Then
        Return String.Empty
      End If

      ' A fifth byte of zero rejects the reply.
      Select Case source(4)
        Case &H0
          Return String.Empty
      End Select

      Dim result As New DiscoveryResult(source)

      ' A reply that is not exactly 89 bytes has no model name and is dropped here.
      If Not DetectingTarget.Equals(result.ModelName, StringComparison.Ordinal) Then
        Return String.Empty
      End If

      Return result.PrimaryAddress.ToString()

    End Function
#End Region

  End Class

End Namespace
