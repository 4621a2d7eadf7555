' Stand-in for the controller's answer to the multicast address search of MidarelSFC
' (MulticastSearcher, MulticastMultiSearcher): the request FF 10 48 02 00 to 224.0.0.1:31048 gets
' a 78-byte reply, sent straight back to the requesting address and port. The reply suits both
' parsers as they are written: bytes 0-4 FF 10 48 12 01 (MulticastMultiSearcher.Detect), 8-11 the
' address and 12-13 the port, little-endian (DeviceAddress), 14-25 address, mask and gateway of
' the wired interface and 40-51 those of Wi-Fi, here zero (DeviceInterface). With a model name the
' stand-in also answers as the Wi-Fi control interface at its address: a second reply, the first
' followed by the model name in ASCII (DiscoveryResult). The single search takes the first reply,
' the multi search the one with the model name it looks for.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class SearchResponder

	Public Const Group As String = "224.0.0.1"
	Public Const Port As Integer = 31048
	Private Const ReplyLength As Integer = 78
	Private Const EthernetLocation As Integer = 14

	Private Shared ReadOnly Request As Byte() = New Byte() {&HFF, &H10, &H48, &H2, &H0}

	Private ReadOnly _address As IPAddress
	Private ReadOnly _disk As ControllerDisk
	Private ReadOnly _model As String
	Private _receiver As UdpClient
	Private _sender As UdpClient

	''' <param name="model">The model name of the Wi-Fi control interface reply; empty: no such reply.</param>
	Public Sub New(ByVal address As IPAddress, ByVal disk As ControllerDisk, ByVal model As String)
		_address = address
		_disk = disk
		_model = model
	End Sub

	''' <summary>
	''' The receiver is bound to the group address itself, with ReuseAddress (Mono sets it on every
	''' socket, the searchers' too), so the searchers can still bind 0.0.0.0:31048 and the replies
	''' sent to a searcher's port 31048 reach the searcher, not this socket.
	''' </summary>
	Public Sub Start()
		_receiver = New UdpClient()
		_receiver.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
		_receiver.Client.Bind(New IPEndPoint(IPAddress.Parse(Group), Port))
		_receiver.JoinMulticastGroup(IPAddress.Parse(Group), _address)
		_sender = New UdpClient(New IPEndPoint(_address, 0))
		Dim receiving As New Thread(AddressOf Receive) With {.IsBackground = True}
		receiving.Start()
	End Sub

	Private Sub Receive()
		Do
			Dim remote As New IPEndPoint(IPAddress.Any, 0)
			Dim data As Byte() = _receiver.Receive(remote)
			If data.SequenceEqual(Request) Then
				Dim reply As Byte() = CreateReply()
				_sender.Send(reply, reply.Length, remote)
				If _model <> String.Empty Then
					Dim named As Byte() = reply.Concat(Text.Encoding.ASCII.GetBytes(_model)).ToArray()
					_sender.Send(named, named.Length, remote)
				End If
				Console.WriteLine("search: answered {0}", remote)
			End If
		Loop
	End Sub

	Private Function CreateReply() As Byte()
		Dim reply(ReplyLength - 1) As Byte
		Dim header As Byte() = New Byte() {&HFF, &H10, &H48, &H12, &H1}
		header.CopyTo(reply, 0)
		_address.GetAddressBytes().CopyTo(reply, 8)
		BitConverter.GetBytes(CUShort(Port)).CopyTo(reply, 12)
		_address.GetAddressBytes().CopyTo(reply, EthernetLocation)
		IPAddress.Parse(_disk.GetInterfaceValue("NETMASK", "255.0.0.0")).GetAddressBytes().CopyTo(reply, EthernetLocation + 4)
		IPAddress.Parse(_disk.GetInterfaceValue("GATEWAY", "0.0.0.0")).GetAddressBytes().CopyTo(reply, EthernetLocation + 8)
		Return reply
	End Function

End Class
