' Chooses DartSshClient when the server's "SystemDefault" parameter is a SystemModelDefault
' reporting SSL for Telnet. Any other case, including a missing parameter, gets
' FrameworkTelnetClient.
Imports Midarel.Entity
Imports Midarel.IT.Entity

Namespace Connects
	Public Module RemoteLoginFactory
		Public Function Create(server As ServerEntity) As IRemoteLoginClient
			Dim systemDefault = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)
			If systemDefault IsNot Nothing AndAlso systemDefault.IsConnectionSSL(ConnectionMethodType.Telnet) Then
				Return New DartSshClient()
			End If
			Return New FrameworkTelnetClient()
		End Function
	End Module
End Namespace
