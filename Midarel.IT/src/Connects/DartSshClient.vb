' Adapts the Dart.Ssh component to IRemoteLoginClient so an SSH shell can be driven like a Telnet
' login. Login connects on port 22, authenticates, opens a shell and waits for the command prompt.
' WaitFor, Send, Stream and a later ReceiveTimeout all act on the session stream that Login
' creates, so Login must run before them. Close disposes that stream first, then closes the
' connection.
Imports PSC.Framework
Imports PSC.Framework.Net
Imports Dart.Ssh

Namespace Connects
	Public Class DartSshClient
		Implements IRemoteLoginClient

		''' <summary>
		''' Login always sets this port; the server argument supplies only the host.
		''' </summary>
		Private Const PortNo As Integer = 22

		Private _baseClient As Dart.Ssh.Ssh
		Private _sessionStream As SessionStream
		Private _segmentedStream As SegmentedStream


		Public Sub New()
			_baseClient = New Dart.Ssh.Ssh()
		End Sub

		Private _receiveTimeout As Integer
		Private _ConnectTimeout As Integer
		Public Property ConnectTimeout() As Integer Implements IRemoteLoginClient.ConnectTimeout
			Get
				Return _ConnectTimeout
			End Get
			Set(ByVal Value As Integer)
				_ConnectTimeout = Value
			End Set
		End Property

		Public Property ReceiveTimeout() As Integer Implements IRemoteLoginClient.ReceiveTimeout
			Get
				Return _receiveTimeout
			End Get
			Set(ByVal value As Integer)
				_receiveTimeout = value
				' Before Login there is no session stream, so the value is only stored; Login sets
				' the read timeout itself.
				If _sessionStream IsNot Nothing Then
					_sessionStream.ReadTimeout = _receiveTimeout
				End If
			End Set
		End Property

		Public Property Charset() As String Implements IRemoteLoginClient.Charset
			Get
				Return _baseClient.Encoding.WebName
			End Get
			Set(ByVal value As String)
				_baseClient.Encoding = System.Text.Encoding.GetEncoding(value)
			End Set
		End Property

		Public ReadOnly Property Stream() As SegmentedStream Implements IRemoteLoginClient.Stream
			Get
				' Built at first access around the session stream present then. Login clears it, so
				' it is rebuilt around the new session stream.
				If _segmentedStream Is Nothing Then
					_segmentedStream = New SegmentedStream(_sessionStream)
				End If
				Return _segmentedStream
			End Get
		End Property

		Public ReadOnly Property Connected() As Boolean Implements IRemoteLoginClient.Connected
			Get
				' Any state other than Closed counts as connected.
				Return _baseClient.State <> Dart.Ssh.ConnectionState.Closed
			End Get
		End Property

		Public Function WaitFor(ByVal prompt As String) As String Implements IRemoteLoginClient.WaitFor
			Dim received As Dart.Ssh.Data = _sessionStream.Read(prompt, "")
			Return received.ToString()
		End Function

		Public Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String) Implements IRemoteLoginClient.Login

			_baseClient.Connection.Proxy = Nothing
			_baseClient.Connection.RemoteEndPoint.HostNameOrAddress = server
			_baseClient.Connection.RemoteEndPoint.Port = PortNo
			' An open connection is reused, so a repeated Login only authenticates again and
			' starts a new shell.
			If _baseClient.State = Dart.Ssh.ConnectionState.Closed Then
				_baseClient.Connect()
			End If
			_baseClient.Authenticate(username, password)
			_sessionStream = _baseClient.StartShell()
			_segmentedStream = Nothing
			' The first prompt wait gets a fifth of ConnectTimeout: 30000 gives 6000, and CInt
			' rounds 12 / 5 = 2.4 down to 2.
			_sessionStream.ReadTimeout = CInt(ConnectTimeout / 5)
			_sessionStream.Read(commandPrompt, "")
			' From here reads time out after ConnectTimeout until ReceiveTimeout is assigned
			' again.
			_sessionStream.ReadTimeout = ConnectTimeout
		End Sub

		''' <summary>
		''' Both wait strings are ignored; authentication goes through the four-argument Login.
		''' </summary>
		Public Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String) Implements IRemoteLoginClient.Login

			Login(server, username, password, commandPrompt)
		End Sub

		Public Sub Send(ByVal buffer As String) Implements IRemoteLoginClient.Send
			_sessionStream.Write(buffer)
		End Sub

		Public Sub Close() Implements IRemoteLoginClient.Close
			If _sessionStream IsNot Nothing Then
				_sessionStream.Dispose()
			End If
			_baseClient.Close()
		End Sub
	End Class
End Namespace
