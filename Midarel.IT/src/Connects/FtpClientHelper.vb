' Walks a remote path from the root, trying MakeDirectory at each level and entering it, then
' returns to "/".
Imports PSC.Framework
Imports PSC.Framework.Net.Ftp

Namespace Connects
	Public Module FtpClientHelper
		''' <summary>
		''' 检查目录是否存在，但不存在，创建目录
		''' </summary>
		Public Sub MakeDirectoryRecursively(ftp As IFtpClient, remoteDirectory As String)
			Dim result As Invoke
			Dim temp As String = ""
			ftp.SetDirectory("/")
			' Empty segments are dropped: "/a//b/" tries "/a" then "/a/b", and each result is
			' ignored.
			For Each dir As String In remoteDirectory.Split(New String() {"/"}, StringSplitOptions.RemoveEmptyEntries)
				temp &= "/" & dir
				result = ftp.Invoke(FtpCommand.MakeDirectory, temp, False)
				ftp.SetDirectory(temp)
			Next
			ftp.SetDirectory("/")
		End Sub
	End Module
End Namespace
