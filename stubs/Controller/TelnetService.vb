' Stand-in for the controller's Telnet port: the listener the scripts' "login" step connects to
' (Midarel.IT's CommandManager, Telnet service; the programs' FrameworkTelnetClient). Each connection gets
' a TelnetSession; "reboot" drops every connection and closes the port for a while, as the
' "telnet noneresponsereboot" step expects.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class TelnetService

	Private ReadOnly _address As IPAddress
	Private ReadOnly _port As Integer
	Private ReadOnly _rebootSeconds As Integer
	Private ReadOnly _clients As New List(Of TcpClient)()
	Private ReadOnly _lock As New Object()
	Private _listener As TcpListener

	Public Sub New(ByVal address As IPAddress, ByVal port As Integer, ByVal disk As ControllerDisk,
	               ByVal user As String, ByVal password As String, ByVal prompt As String, ByVal rebootSeconds As Integer)
		_address = address
		_port = port
		_rebootSeconds = rebootSeconds
		Me.Disk = disk
		Me.User = user
		Me.Password = password
		Me.Prompt = prompt
	End Sub

	Public ReadOnly Property Disk As ControllerDisk

	''' <summary>Empty: the console asks for the password only ("Password : ").</summary>
	Public ReadOnly Property User As String

	Public ReadOnly Property Password As String

	Public ReadOnly Property Prompt As String

	Public Sub Start()
		SyncLock _lock
			_listener = New TcpListener(_address, _port)
			_listener.Start()
			Dim accepting As New Thread(AddressOf Accept) With {.IsBackground = True}
			accepting.Start(_listener)
		End SyncLock
	End Sub

	Private Sub Accept(ByVal state As Object)
		Dim listener As TcpListener = CType(state, TcpListener)
		Try
			Do
				Dim client As TcpClient = listener.AcceptTcpClient()
				SyncLock _lock
					_clients.Add(client)
				End SyncLock
				Dim session As New TelnetSession(Me, client)
				Dim running As New Thread(AddressOf session.Run) With {.IsBackground = True}
				running.Start()
			Loop
		Catch ex As SocketException
			' The listener was stopped by a reboot (Mono: "Not listening").
		Catch ex As InvalidOperationException
		Catch ex As ObjectDisposedException
		End Try
	End Sub

	''' <summary>Called by a session when its connection has ended.</summary>
	Public Sub Remove(ByVal client As TcpClient)
		SyncLock _lock
			_clients.Remove(client)
		End SyncLock
		client.Close()
	End Sub

	''' <summary>
	''' Drops every connection and the port at once, and listens again after the reboot time, on a
	''' thread of its own so that the calling session can end.
	''' </summary>
	Public Sub Reboot()
		SyncLock _lock
			_listener.Stop()
			For Each client As TcpClient In _clients
				Try
					client.Client.Shutdown(SocketShutdown.Both)
				Catch ex As SocketException
				End Try
				client.Close()
			Next
			_clients.Clear()
		End SyncLock
		Console.WriteLine("telnet: reboot, listening again in {0} s", _rebootSeconds)
		Dim restarting As New Thread(Sub()
			                             Thread.Sleep(_rebootSeconds * 1000)
			                             Start()
			                             Console.WriteLine("telnet: up again")
		                             End Sub) With {.IsBackground = True}
		restarting.Start()
	End Sub

End Class
