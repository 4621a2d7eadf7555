' Checks that a client version fits the versions recorded on a ServerEntity by comparing only the
' text before the first dot, and throws VersionMismatchException on a difference. A blank version
' on either side skips that check.
Imports Midarel.Entity

Namespace Manager
Public Module UploadVersionValidator

	Public Sub Validate(ByVal server As ServerEntity, ByVal clientVersion As String, Optional ByVal singleOnly As Boolean = False)

		If server Is Nothing Then Throw New ArgumentNullException("server")

		ValidateVersionString(server.Version, clientVersion)
		' With singleOnly, only the main Version is checked. Otherwise the UI, Web and EM versions
		' must also share the client's leading part.
		If singleOnly Then Return
		ValidateVersionString(server.UIVersion, clientVersion)
		ValidateVersionString(server.WebVersion, clientVersion)
		ValidateVersionString(server.EMVersion, clientVersion)
	End Sub

	Public Sub ValidateRomAndWeb(ByVal server As ServerEntity, ByVal clientRomVersion As String, ByVal clientWebVersion As String)

		If server Is Nothing Then Throw New ArgumentNullException("server")

		ValidateVersionString(server.Version, clientRomVersion)
		ValidateVersionString(server.WebVersion, clientWebVersion)
	End Sub

	Private Sub ValidateVersionString(ByVal serverVersion As String, ByVal clientVersion As String)
		
		If String.IsNullOrEmpty(serverVersion) Then Return
		If String.IsNullOrEmpty(clientVersion) Then Return

		' For example, server 3.10 and client 3.2 pass because both give 3, while 3.2 against 30.2
		' throws. The comparison is ordinal.
		If Not String.Equals(serverVersion.Split("."c)(0), clientVersion.Split("."c)(0)) Then Throw New VersionMismatchException(serverVersion, clientVersion)
	End Sub

End Module
End Namespace
