' Stand-in for Dart.Ssh.SftpException (outside library): an SFTP request the server refused.

''' <summary>
''' Message is the SFTP status followed by the path in parentheses, e.g. "No such file (/data/a.xml)":
''' MidarelSFC's ProxyInvoker tolerates a missing remote file by the prefix "No such file (".
''' </summary>
Public Class SftpException
    Inherits Exception

    Friend Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub

    ''' <summary>Turns the SSH.NET error of a request on path into an SftpException.</summary>
    Friend Shared Function From(ex As Renci.SshNet.Common.SshException, path As String) As SftpException
        If TypeOf ex Is Renci.SshNet.Common.SftpPathNotFoundException Then
            Return New SftpException("No such file (" & path & ")", ex)
        ElseIf TypeOf ex Is Renci.SshNet.Common.SftpPermissionDeniedException Then
            Return New SftpException("Permission denied (" & path & ")", ex)
        End If
        ' Any other status the server sends back ("Failure", ...).
        Return New SftpException(ex.Message & " (" & path & ")", ex)
    End Function

End Class
