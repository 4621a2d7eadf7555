' Pulls the value of the "version" key out of a JSON-like response by plain text search. It stores
' that value on the server, together with the current time as its release.
Imports Midarel.Entity

Namespace Manager
Public Class VersionAnalyzeManager

	Public Sub AnalyzeForWifiControl(ByVal server As ServerEntity, ByVal response As String)
		Dim endIndex As Integer
		Dim versionAspect As String = """version"":"
		Dim versionStartIndex As Integer = response.IndexOf(versionAspect)
		If (versionStartIndex < 0) Then Throw New ApplicationException("バージョン情報が見つからない。")
		' The value ends at the next comma, or at the closing brace when no comma follows. For
		' example, {"version":"1.2"} gives 1.2 once quotes are trimmed.
		endIndex = response.Substring(versionStartIndex + versionAspect.Length).IndexOf(",")
		If (endIndex < 0) Then endIndex = response.Substring(versionStartIndex + versionAspect.Length).IndexOf("}")

		server.Version = response.Substring(versionStartIndex + versionAspect.Length).Substring(0, endIndex).Trim(""""c)
		server.Release = DateTime.Now
	End Sub

End Class
End Namespace
