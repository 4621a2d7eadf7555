' Picks the FTP client from the server's "SystemDefault" parameter: DartSftpClient when it is a
' SystemModelDefault reporting SSL for FTP. Otherwise, including when the parameter is missing or
' of another type, it returns FrameworkFtpClient.
Imports Midarel.Entity
Imports Midarel.IT.Entity

Namespace Connects
	Public Module FtpClientFactory
		Public Function Create(server As ServerEntity) As IFtpClient
			Dim systemDefault = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)
			If systemDefault IsNot Nothing AndAlso systemDefault.IsConnectionSSL(ConnectionMethodType.FTP) Then
				Return New DartSftpClient()
			End If
			Return New FrameworkFtpClient()
		End Function
	End Module
End Namespace
