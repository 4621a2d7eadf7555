' Stand-in for Dart.Ssh.Ssh (outside library): an SSH session with an interactive shell, doing the work
' through SSH.NET's SshClient.

Imports Renci.SshNet

Public Class Ssh

    Private _client As SshClient
    Private _encoding As System.Text.Encoding = System.Text.Encoding.UTF8

    Public ReadOnly Property Connection As New ConnectionSettings

    Public Property Encoding As System.Text.Encoding
        Get
            Return _encoding
        End Get
        Set(value As System.Text.Encoding)
            _encoding = value
            If _client IsNot Nothing Then _client.ConnectionInfo.Encoding = value
        End Set
    End Property

    Public ReadOnly Property State As ConnectionState
        Get
            Return If(_client IsNot Nothing AndAlso _client.IsConnected, ConnectionState.Connected, ConnectionState.Closed)
        End Get
    End Property

    ''' <summary>
    ''' SSH.NET connects and logs in in one step, which needs the user and password: the connection is made
    ''' by Authenticate.
    ''' </summary>
    Public Sub Connect()
    End Sub

    ''' <summary>Connects to Connection.RemoteEndPoint and logs in with the password; does nothing while connected.</summary>
    Public Sub Authenticate(user As String, password As String)
        If Me.State <> ConnectionState.Closed Then Return
        If _client IsNot Nothing Then _client.Dispose()
        _client = New SshClient(Connection.CreateInfo(user, password, 0, _encoding))
        _client.Connect()
    End Sub

    ''' <summary>Opens an interactive shell on a terminal.</summary>
    Public Function StartShell() As SessionStream
        Return New SessionStream(_client.CreateShellStream("vt100", 80, 24, 0, 0, 4096))
    End Function

    Public Sub Close()
        If _client Is Nothing Then Return
        _client.Disconnect()
        _client.Dispose()
        _client = Nothing
    End Sub

End Class
