' Stand-in for Dart.Ssh connection settings (outside library): the endpoint that Ssh and Sftp connect to.

''' <summary>Where a session connects: the callers clear Proxy and set RemoteEndPoint before connecting.</summary>
Public Class ConnectionSettings

    ''' <summary>Nothing connects directly (the only value the callers set); SSH.NET is given no proxy.</summary>
    Public Property Proxy As ProxySettings

    Public ReadOnly Property RemoteEndPoint As New EndPointSettings

    ''' <summary>SSH.NET's settings for a password login at RemoteEndPoint; a timeout of 0 or less keeps SSH.NET's own.</summary>
    Friend Function CreateInfo(user As String, password As String, timeout As Integer, encoding As System.Text.Encoding) As Renci.SshNet.ConnectionInfo
        Dim info As New Renci.SshNet.ConnectionInfo(RemoteEndPoint.HostNameOrAddress, RemoteEndPoint.Port, user,
                                                     New Renci.SshNet.PasswordAuthenticationMethod(user, password))
        If timeout > 0 Then info.Timeout = TimeSpan.FromMilliseconds(timeout)
        info.Encoding = encoding
        Return info
    End Function

End Class

''' <summary>Type of ConnectionSettings.Proxy; callers only set it to Nothing.</summary>
Public Class ProxySettings
End Class

Public Class EndPointSettings

    Public Property HostNameOrAddress As String = String.Empty

    Public Property Port As Integer = 22

End Class
