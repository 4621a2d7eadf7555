' Stand-in for Dart.Ssh.ListEntry and Dart.Ssh.SftpFileAttributes (outside library): one entry of a remote
' directory and the attributes of a remote path, built from SSH.NET's attributes.
'
' ListEntry is Friend and seen by Midarel.IT alone (AssemblyInfo.vb): MidarelSFC's ProxyInvoker imports Dart.Ssh and
' PSC.Framework.Net.Ftp together and means the framework's ListEntry, which a public Dart.Ssh.ListEntry
' would make ambiguous.

Imports System.Globalization
Imports SshNetAttributes = Renci.SshNet.Sftp.SftpFileAttributes

Friend Class ListEntry

    Friend Sub New(file As Renci.SshNet.Sftp.ISftpFile)
        Me.FileName = file.Name
        Me.LongEntry = ModeBits.ToLongEntry(file.Name, file.Attributes)
    End Sub

    Public ReadOnly Property FileName As String

    ''' <summary>The entry as a line of `ls -l`, e.g. "drwxr-xr-x    1 1000     1000         4096 Mar 05 12:30 data".</summary>
    Public ReadOnly Property LongEntry As String

End Class

Public Class SftpFileAttributes

    Friend Sub New(attributes As SshNetAttributes)
        Me.Permissions = ModeBits.FromAttributes(attributes)
    End Sub

    ''' <summary>The st_mode bits: file type and permissions, e.g. &amp;H41ED for a directory with 0755.</summary>
    Public ReadOnly Property Permissions As Integer

End Class

''' <summary>SSH.NET gives the mode as flags only and no long name: both are rebuilt here.</summary>
Friend Module ModeBits

    Friend Function FromAttributes(a As SshNetAttributes) As Integer
        Dim mode As Integer = 0
        If a.IsDirectory Then mode = &H4000
        If a.IsRegularFile Then mode = &H8000
        If a.IsSymbolicLink Then mode = &HA000
        If a.IsCharacterDevice Then mode = &H2000
        If a.IsBlockDevice Then mode = &H6000
        If a.IsNamedPipe Then mode = &H1000
        If a.IsSocket Then mode = &HC000
        Dim flags As Boolean() = {a.OwnerCanRead, a.OwnerCanWrite, a.OwnerCanExecute,
                                  a.GroupCanRead, a.GroupCanWrite, a.GroupCanExecute,
                                  a.OthersCanRead, a.OthersCanWrite, a.OthersCanExecute}
        For i As Integer = 0 To 8
            If flags(i) Then mode = mode Or (1 << (8 - i))
        Next
        Return mode
    End Function

    ''' <summary>
    ''' The line `ls -l` (and an FTP server's LIST) prints: type and rwx, links, owner, group, size, date, name.
    ''' The date is "MMM dd HH:mm" within the last half year, "MMM dd yyyy" before.
    ''' </summary>
    Friend Function ToLongEntry(name As String, a As SshNetAttributes) As String
        Dim mode As Integer = FromAttributes(a)
        Dim text As New System.Text.StringBuilder
        Select Case mode And &HF000
            Case &H4000 : text.Append("d"c)
            Case &HA000 : text.Append("l"c)
            Case &H2000 : text.Append("c"c)
            Case &H6000 : text.Append("b"c)
            Case &H1000 : text.Append("p"c)
            Case &HC000 : text.Append("s"c)
            Case Else : text.Append("-"c)
        End Select
        For i As Integer = 8 To 0 Step -1
            text.Append(If((mode And (1 << i)) <> 0, "rwx"(2 - i Mod 3), "-"c))
        Next
        Dim written As DateTime = a.LastWriteTime
        Dim dateFormat As String = If(written > DateTime.Now.AddMonths(-6) AndAlso written <= DateTime.Now.AddDays(1), "MMM dd HH:mm", "MMM dd yyyy")
        Return String.Format(CultureInfo.InvariantCulture, "{0} {1,4} {2,-8} {3,-8} {4,12} {5} {6}",
                             text, 1, a.UserId, a.GroupId, a.Size, written.ToString(dateFormat, CultureInfo.InvariantCulture), name)
    End Function

End Module
