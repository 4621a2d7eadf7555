' Exposes the PSC.Framework Telnet client through IRemoteLoginClient, and RemoteLoginFactory
' returns it as the fallback when SSH is not configured. Every member forwards to one inner Telnet
' instance, so timeouts, charset, connection state and the stream all live there.
Imports PSC.Framework
Imports PSC.Framework.Net

Namespace Connects
	Public Class FrameworkTelnetClient
		Implements IRemoteLoginClient

		Private ReadOnly _baseClient As Telnet.Telnet

		Public Sub New()
			_baseClient = New Telnet.Telnet()
		End Sub

		''' <summary>
		''' Unlike DartSshClient, both timeouts are held by the inner client, so values set before
		''' Login are stored there rather than in this class.
		''' </summary>
		Public Property ConnectTimeout As Integer Implements IRemoteLoginClient.ConnectTimeout
			Get
				Return _baseClient.ConnectTimeout
			End Get
			Set(value As Integer)
				_baseClient.ConnectTimeout = value
			End Set
		End Property

		Public Property ReceiveTimeout As Integer Implements IRemoteLoginClient.ReceiveTimeout
			Get
				Return _baseClient.ReceiveTimeout
			End Get
			Set(value As Integer)
				_baseClient.ReceiveTimeout = value
			End Set
		End Property

		Public Property Charset As String Implements IRemoteLoginClient.Charset
			Get
				Return _baseClient.Charset
			End Get
			Set(value As String)
				_baseClient.Charset = value
			End Set
		End Property

		Public ReadOnly Property Connected As Boolean Implements IRemoteLoginClient.Connected
			Get
				Return _baseClient.Connected
			End Get
		End Property

		''' <summary>
		''' Returns the inner client's stream each time instead of caching one here.
		''' </summary>
		Public ReadOnly Property Stream As SegmentedStream Implements IRemoteLoginClient.Stream
			Get
				Return _baseClient.Stream
			End Get
		End Property

		Public Function WaitFor(prompt As String) As String Implements IRemoteLoginClient.WaitFor
			Return _baseClient.WaitFor(prompt)
		End Function

		Public Sub Login(server As String, username As String, password As String, commandPrompt As String) Implements IRemoteLoginClient.Login
			_baseClient.Login(server, username, password, commandPrompt)
		End Sub

		''' <summary>
		''' The wait strings are passed on, whereas the SSH adapter drops them.
		''' </summary>
		Public Sub Login(server As String, username As String, usernameWaitString As String, password As String, passwordWaitString As String,
			commandPrompt As String) Implements IRemoteLoginClient.Login
			_baseClient.Login(server, username, usernameWaitString, password, passwordWaitString, commandPrompt)
		End Sub

		Public Sub Send(buffer As String) Implements IRemoteLoginClient.Send
			_baseClient.Send(buffer)
		End Sub

		''' <summary>
		''' Only the inner client is closed; this class owns nothing else.
		''' </summary>
		Public Sub Close() Implements IRemoteLoginClient.Close
			_baseClient.Close()
		End Sub
	End Class
End Namespace
