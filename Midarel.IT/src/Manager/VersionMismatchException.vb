' The exception raised when server and client versions disagree. The two-string constructor builds
' a message naming both versions and keeps them for the ServerVersion and ClientVersion
' properties.
Namespace Manager
Public Class VersionMismatchException
	Inherits Exception

	Private _serverVersion As String
	Private _clientVersion As String

	''' <summary>
	''' Supplies a fixed default message.
	''' </summary>
	Public Sub New()
		Me.New("バージョンが一致しませんでした。")
	End Sub

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As String, ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub

	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	''' <summary>
	''' This is the only constructor that sets the two version fields, so after any other
	''' constructor both read Nothing.
	''' </summary>
	Public Sub New(ByVal serverVersion As String, ByVal clientVersion As String)
		Me.New(String.Format("バージョンが一致しませんでした。Server:{0} Client:{1}", serverVersion, clientVersion))
		_serverVersion = serverVersion
		_clientVersion = clientVersion
	End Sub

	Public ReadOnly Property ServerVersion As String
		Get
			Return _serverVersion
		End Get
	End Property

	Public ReadOnly Property ClientVersion As String
		Get
			Return _clientVersion
		End Get
	End Property

End Class
End Namespace
