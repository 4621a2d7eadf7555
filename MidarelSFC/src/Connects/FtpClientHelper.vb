Imports PSC.Framework.Net.Ftp

Namespace Connects


  Public Module FtpClientHelper


#Region "Delegate"


#End Region


#Region "Methods"


  ''' <summary>
  ''' Makes each prefix from the root, e.g. "a//b/" gives "/a" then "/a/b"; one that exists is
  ''' refused without error. Empty segments are skipped, and the client is always left at "/".
  ''' </summary>
  Public Sub MakeDirectoryRecursively(ByVal ftp As Midarel.IT.Connects.IFtpClient, ByVal remoteDirectory As String)
    ftp.SetDirectory("/")

    Dim path As String = ""
    For Each item As String In remoteDirectory.Split(New [String]() {"/"}, StringSplitOptions.RemoveEmptyEntries)
      path &= "/" & item
      Dim result As Invoke = ftp.Invoke(FtpCommand.MakeDirectory, path, False)
      ftp.SetDirectory(path)
    Next item
    ftp.SetDirectory("/")

  End Sub


#End Region


#Region "Get/Set"


#End Region


#Region "Event"


#End Region

  End Module


End Namespace
