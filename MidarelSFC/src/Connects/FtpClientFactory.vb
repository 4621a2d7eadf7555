' Returns the SSL client when the server's "SystemDefault" parameter is a SystemModelDefault
' reporting SSL for FTP connections, and FrameworkFtpClient otherwise, including when that
' parameter is missing or of another type.
Imports PSC.Framework.Net
Imports Midarel.IT.Connects
Imports Midarel.Entity
Imports Midarel.SFC.Entity


Namespace Connects


  Public Module FtpClientFactory


#Region "Delegate"


#End Region


#Region "Methods"


  Public Function Create(ByVal server As ServerEntity) As IFtpClient
    Dim model As SystemModelDefault = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)
    If model IsNot Nothing AndAlso model.IsConnectionSSL(ConnectionMethodType.Ftp) Then
      Return New DartSftpClient()
    Else
      Return New FrameworkFtpClient()
    End If
  End Function


#End Region


#Region "Get/Set"


#End Region


#Region "Event"


#End Region


End Module


End Namespace
