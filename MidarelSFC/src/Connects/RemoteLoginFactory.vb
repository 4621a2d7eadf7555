' Picks the remote login client per server: the SSL client when the server's "SystemDefault"
' parameter is a SystemModelDefault reporting SSL for Telnet connections, otherwise
' FrameworkTelnetClient, also when that parameter is missing or not a SystemModelDefault.
Imports Midarel.Entity
Imports Midarel.SFC.Entity


Namespace Connects


  Public Module RemoteLoginFactory


#Region "Delegate"


#End Region


#Region "Methods"


  Public Function Create(ByVal server As ServerEntity) As Midarel.IT.Connects.IRemoteLoginClient
    Dim model As SystemModelDefault = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)
    If model IsNot Nothing AndAlso model.IsConnectionSSL(ConnectionMethodType.Telnet) Then
      Return New Midarel.IT.Connects.DartSshClient()
    Else
      Return New Connects.FrameworkTelnetClient()
    End If
  End Function


#End Region


#Region "Get/Set"


#End Region


#Region "Event"


#End Region


  End Module


End Namespace
