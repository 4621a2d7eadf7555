' Stand-in for Dart.Ssh.Sftp (outside library): an SFTP session, doing the work through SSH.NET's SftpClient.

Imports System.IO
Imports Renci.SshNet
Imports Renci.SshNet.Common

''' <summary>
''' Relative paths resolve against WorkingDirectory (ChangeWorkingDirectory moves it). SSH.NET resolves some
''' of them against the login directory instead (Open), so every path is made absolute here first.
''' Errors the server reports come back as SftpException.
''' </summary>
Public Class Sftp

    Private _client As SftpClient
    Private _timeout As Integer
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

    Public ReadOnly Property WorkingDirectory As String
        Get
            Return _client.WorkingDirectory
        End Get
    End Property

    ''' <summary>
    ''' SSH.NET connects and logs in in one step, which needs the user and password: the connection is made
    ''' by Authenticate, within the timeout (milliseconds) given here.
    ''' </summary>
    Public Sub Connect(timeout As Integer)
        _timeout = timeout
    End Sub

    ''' <summary>Connects to Connection.RemoteEndPoint and logs in with the password; does nothing while connected.</summary>
    Public Sub Authenticate(user As String, password As String)
        If Me.State <> ConnectionState.Closed Then Return
        If _client IsNot Nothing Then _client.Dispose()
        _client = New SftpClient(Connection.CreateInfo(user, password, _timeout, _encoding))
        _client.Connect()
    End Sub

    ''' <summary>Drops the session at once.</summary>
    Public Sub Abort()
        If _client IsNot Nothing Then _client.Dispose()
        _client = Nothing
    End Sub

    Public Sub Close()
        If _client Is Nothing Then Return
        _client.Disconnect()
        Abort()
    End Sub

    Public Sub ChangeWorkingDirectory(path As String)
        Run(path, Sub() _client.ChangeDirectory(Absolute(path)))
    End Sub

    ''' <summary>The entries of a remote directory, "." and ".." included; none when it doesn't exist.</summary>
    Friend Function List(path As String) As List(Of ListEntry)
        Dim entries As New List(Of ListEntry)
        Try
            For Each file In _client.ListDirectory(Absolute(path))
                entries.Add(New ListEntry(file))
            Next
        Catch ex As SftpPathNotFoundException
        End Try
        Return entries
    End Function

    ''' <summary>The attributes of path; SSH.NET reads them without following a symbolic link, whatever followLinks says.</summary>
    Public Function GetAttributes(path As String, followLinks As Boolean) As SftpFileAttributes
        Return Run(path, Function() New SftpFileAttributes(_client.GetAttributes(Absolute(path))))
    End Function

    ''' <summary>Creates a directory with the permission bits given (e.g. &amp;H1ED for 0755).</summary>
    Public Sub CreateDirectory(path As String, permissions As Integer)
        Dim full As String = Absolute(path)
        Run(path, Sub()
                      _client.CreateDirectory(full)
                      ' SSH.NET takes the octal digits written as a decimal number: 0755 as 755.
                      _client.ChangePermissions(full, Short.Parse(Convert.ToString(permissions And &H1FF, 8)))
                  End Sub)
    End Sub

    ''' <summary>Removes a directory with everything below it; the result holds one entry per file or directory removed below it.</summary>
    Public Function RemoveDirectory(path As String) As RemoveResult()
        Dim removed As New List(Of RemoveResult)
        RemoveTree(Absolute(path), removed)
        Return removed.ToArray()
    End Function

    Private Sub RemoveTree(full As String, removed As List(Of RemoveResult))
        For Each file In Run(full, Function() _client.ListDirectory(full))
            If file.Name = "." OrElse file.Name = ".." Then Continue For
            If file.IsDirectory Then
                RemoveTree(file.FullName, removed)
            Else
                Run(file.FullName, Sub() _client.DeleteFile(file.FullName))
            End If
            removed.Add(New RemoveResult())
        Next
        Run(full, Sub() _client.DeleteDirectory(full))
    End Sub

    ''' <summary>Deletes a file (or a symbolic link).</summary>
    Public Sub Remove(path As String)
        Run(path, Sub() _client.DeleteFile(Absolute(path)))
    End Sub

    ''' <summary>Downloads a remote file into localPath, overwriting it.</summary>
    Public Function [Get](remotePath As String, localPath As String, mode As CopyMode) As CopyResult
        Using local As New FileStream(localPath, IO.FileMode.Create, FileAccess.Write)
            Run(remotePath, Sub() _client.DownloadFile(Absolute(remotePath), local))
        End Using
        Return New CopyResult()
    End Function

    ''' <summary>A stream that writes the remote file from offset on; at offset 0 the file is created or emptied first.</summary>
    Public Function Put(remotePath As String, offset As Long) As Stream
        Dim remote As Stream = Run(remotePath, Function() _client.Open(Absolute(remotePath), If(offset = 0, IO.FileMode.Create, IO.FileMode.OpenOrCreate), FileAccess.Write))
        If offset <> 0 Then remote.Seek(offset, SeekOrigin.Begin)
        Return remote
    End Function

    Private Function Absolute(path As String) As String
        If String.IsNullOrEmpty(path) Then Return _client.WorkingDirectory
        If path.StartsWith("/") Then Return path
        Return _client.WorkingDirectory.TrimEnd("/"c) & "/" & path
    End Function

    ''' <summary>Runs one SFTP request on path, turning what the server refuses into SftpException.</summary>
    Private Function Run(Of T)(path As String, request As Func(Of T)) As T
        Try
            Return request()
        Catch ex As SshException When Not TypeOf ex Is SshConnectionException
            Throw SftpException.From(ex, path)
        End Try
    End Function

    Private Sub Run(path As String, request As Action)
        Run(path, Function()
                      request()
                      Return True
                  End Function)
    End Sub

End Class
