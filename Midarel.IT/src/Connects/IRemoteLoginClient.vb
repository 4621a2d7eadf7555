' Declares a remote-login client contract. Timeouts and charset are set as properties, and Login
' opens a session given a server, credentials and the command prompt text. Send and WaitFor then
' exchange text until Close.
Imports PSC.Framework.Net

Namespace Connects
Public Interface IRemoteLoginClient

	Property ConnectTimeout As Integer
	Property ReceiveTimeout As Integer

	Property Charset As String

	ReadOnly Property Stream() As SegmentedStream

	ReadOnly Property Connected As Boolean

	Function WaitFor(ByVal prompt As String) As String
	Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String)
	Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String)
	Sub Send(ByVal buffer As String)
	Sub Close()

End Interface
End Namespace
