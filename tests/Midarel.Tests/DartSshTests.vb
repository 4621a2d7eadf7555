Imports System.IO
Imports Xunit
Imports Midarel.IT.Connects
Imports PSC.Framework.Net.Ftp

''' <summary>
''' Midarel.IT's SFTP and SSH clients (the connections of models whose UseConnectionSSL asks for SSH) against the test
''' OpenSSH server on 127.0.0.1:22 that .ci/run starts with stubs/Dart.Ssh/test-sshd.sh.
''' </summary>
Public Class DartSshTests

    Private Const Server As String = "127.0.0.1"
    Private Const User As String = "midareltest"
    Private Const Password As String = "midareltest"

    Private Shared Function NewFtp() As IFtpClient
        Dim ftp As IFtpClient = New DartSftpClient()
        ftp.Server = Server
        ftp.Username = User
        ftp.Password = Password
        ftp.Timeout = 10000
        Return ftp
    End Function

    Private Shared Function Find(listing As Listing, name As String) As ListEntry
        Return listing.FirstOrDefault(Function(e) e.Name = name)
    End Function

    <Fact>
    Public Sub SftpListsPutsGetsAndDeletesFilesAndFolders()
        Dim ftp As IFtpClient = NewFtp()
        Dim folder As String = "midarel-" & Guid.NewGuid().ToString("N")
        Dim local As String = Path.GetTempFileName()
        Dim back As String = Path.GetTempFileName()
        Try
            File.WriteAllText(local, "settings of the controller")

            ' A folder made, entered, and filled with a file, a subfolder with a file, and an empty subfolder.
            ftp.Invoke(FtpCommand.DoMakeDirectory, folder)
            Assert.True(ftp.Connected)
            ftp.SetDirectory(folder)
            ftp.Put(local, "a.txt")
            ftp.Put(local, "a.txt.old")
            ftp.Invoke(FtpCommand.DoMakeDirectory, "sub")
            ftp.Invoke(FtpCommand.DoMakeDirectory, "empty")
            Using stream As New MemoryStream(Text.Encoding.ASCII.GetBytes("12345"))
                ftp.Put(stream, "sub/b.txt")
            End Using

            Dim listing As Listing = ftp.List("*", True)
            Assert.Equal(EntryType.File, Find(listing, "a.txt").Type)
            Assert.Equal(26L, Find(listing, "a.txt").Size)
            Assert.Equal(EntryType.Directory, Find(listing, "sub").Type)
            Assert.Equal(EntryType.File, Find(ftp.List("b", "sub/", True), "b.txt").Type)
            Assert.Null(Find(ftp.List("b", True), "a.txt"))
            ' A wildcard matches the end of the name.
            Assert.Equal({"a.txt"}, ftp.List("*.txt", True).Select(Function(e) e.Name).ToArray())

            ftp.Get("a.txt", back)
            Assert.Equal("settings of the controller", File.ReadAllText(back))
            Dim files As FtpFile() = ftp.Get("sub/", "b", False)
            Assert.Equal("12345", Text.Encoding.ASCII.GetString(DirectCast(files.Single().LocalStream, MemoryStream).ToArray()))

            ' A missing remote file comes back as the SftpException that MidarelSFC's ProxyInvoker tolerates. Compared by name:
            ' once another test's AppDomain has loaded the program's copy of Dart.Ssh, Mono may hand this domain a second one.
            Dim missing = Assert.ThrowsAny(Of Exception)(Function() ftp.Get("missing.txt", back))
            Assert.Equal(GetType(Dart.Ssh.SftpException).FullName, missing.GetType().FullName)
            Assert.StartsWith("No such file (", missing.Message)

            ' Deletes as the scripts do: a file by folder and name, a folder's content, then the folder.
            ftp.SetDirectory("..")
            ftp.Delete(folder, "a.txt")
            Assert.Null(Find(ftp.List("*", folder, True), "a.txt"))
            Dim deleted As FtpFile() = ftp.Delete(folder, String.Empty, True, True)
            Assert.Equal(FtpFileStatus.Deleted, deleted.Single(Function(f) f.RemoteFileName = "sub").Status)
            Assert.Equal(FtpFileStatus.DirectoryEmpty, deleted.Single(Function(f) f.RemoteFileName = "empty").Status)
            Assert.Equal({".", ".."}, ftp.List("*", folder, True).Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray())
            ftp.Invoke(FtpCommand.RemoveDirectory, folder)
            Assert.Null(Find(ftp.List("midarel-", True), folder))
        Finally
            ftp.Close()
            File.Delete(local)
            File.Delete(back)
        End Try
        Assert.False(ftp.Connected)
    End Sub

    <Fact>
    Public Sub SshLogsInAndRepliesToACommand()
        Dim ssh As IRemoteLoginClient = New DartSshClient()
        ssh.ConnectTimeout = 10000
        Try
            ssh.Login(Server, User, Password, "$ ")
            Assert.True(ssh.Connected)

            ' The reply is the command's output, not its echo.
            ssh.Send("echo reply-$((6*7))" & Chr(13))
            Assert.Contains("reply-42", ssh.WaitFor("reply-42"))

            ' A step with no expected response reads the stream until nothing more comes.
            ssh.ReceiveTimeout = 1000
            ssh.Send("echo second-$((2+3))" & Chr(13))
            Dim received As String = String.Empty
            Assert.Throws(Of IOException)(Sub()
                                              While True
                                                  received &= ssh.Stream.Read()
                                              End While
                                          End Sub)
            Assert.Contains("second-5", received)

            ssh.Close()
            Assert.False(ssh.Connected)
        Finally
            If ssh.Connected Then ssh.Close()
        End Try
    End Sub

End Class
