' Wraps the PSC.Framework FtpClient behind IFtpClient so FtpClientFactory can hand out either this
' class or DartSftpClient. Every member forwards to one inner client with its arguments unchanged
' and returns its result as is. Connection state, credentials, transfer settings and the current
' remote directory therefore all live in that inner client. The wrapper adds no checks, so empty
' or null arguments and any failures pass to and from the inner client untouched.
Imports PSC.Framework.Net.Ftp

Namespace Connects
	Public Class FrameworkFtpClient
		Implements IFtpClient

		''' <summary>
		''' Created once in the constructor and never replaced, so settings made through the
		''' properties persist for the life of the wrapper.
		''' </summary>
		Private ReadOnly _baseClient As FtpClient

		Public Sub New()
			_baseClient = New FtpClient()
		End Sub

		''' <summary>
		''' Server, Timeout, Username, Password, FileType and Charset only read and write the inner
		''' client's properties, so each getter returns exactly what the inner client holds.
		''' </summary>
		Public Property Server As String Implements IFtpClient.Server
			Get
				Return _baseClient.Server
			End Get
			Set(value As String)
				_baseClient.Server = value
			End Set
		End Property

		Public Property Timeout As Integer Implements IFtpClient.Timeout
			Get
				Return _baseClient.Timeout
			End Get
			Set(value As Integer)
				_baseClient.Timeout = value
			End Set
		End Property

		Public Property Username As String Implements IFtpClient.Username
			Get
				Return _baseClient.Username
			End Get
			Set(value As String)
				_baseClient.Username = value
			End Set
		End Property

		Public Property Password As String Implements IFtpClient.Password
			Get
				Return _baseClient.Password
			End Get
			Set(value As String)
				_baseClient.Password = value
			End Set
		End Property

		Public Property FileType As FileType Implements IFtpClient.FileType
			Get
				Return _baseClient.FileType
			End Get
			Set(value As FileType)
				_baseClient.FileType = value
			End Set
		End Property

		Public Property Charset As String Implements IFtpClient.Charset
			Get
				Return _baseClient.Charset
			End Get
			Set(value As String)
				_baseClient.Charset = value
			End Set
		End Property

		''' <summary>
		''' Reports the inner client's own state; the wrapper keeps no flag of its own.
		''' </summary>
		Public ReadOnly Property Connected As Boolean Implements IFtpClient.Connected
			Get
				Return _baseClient.Connected
			End Get
		End Property

		Public Function Invoke(command As FtpCommand) As Invoke Implements IFtpClient.Invoke
			Return _baseClient.Invoke(command)
		End Function

		Public Function Invoke(command As FtpCommand, modifier As String) As Invoke Implements IFtpClient.Invoke
			Return _baseClient.Invoke(command, modifier)
		End Function

		''' <summary>
		''' MakeDirectoryRecursively calls this overload with False as the third argument for every
		''' path level and ignores the returned Invoke.
		''' </summary>
		Public Function Invoke(command As FtpCommand, modifier As String, throwExeption As Boolean) As Invoke Implements IFtpClient.Invoke
			Return _baseClient.Invoke(command, modifier, throwExeption)
		End Function

		Public Sub ApplyExtension() Implements IFtpClient.ApplyExtension
			_baseClient.ApplyExtension()
		End Sub

		Public Sub Clear() Implements IFtpClient.Clear
			_baseClient.Clear()
		End Sub

		Public Sub Clear(milliseconds As Integer) Implements IFtpClient.Clear
			_baseClient.Clear(milliseconds)
		End Sub

		Public Sub Close() Implements IFtpClient.Close
			_baseClient.Close()
		End Sub

		''' <summary>
		''' Moves the inner client's current remote directory; MakeDirectoryRecursively steps
		''' through each level with it and ends at "/".
		''' </summary>
		Public Sub SetDirectory(remoteDirectory As String) Implements IFtpClient.SetDirectory
			_baseClient.SetDirectory(remoteDirectory)
		End Sub

		Public Function List(searchPattern As String, full As Boolean) As Listing Implements IFtpClient.List
			Return _baseClient.List(searchPattern, full)
		End Function

		Public Function List(searchPattern As String, path As String, full As Boolean) As Listing Implements IFtpClient.List
			Return _baseClient.List(searchPattern, path, full)
		End Function

		''' <summary>
		''' Each Get overload maps one-to-one onto the inner overload with the same parameter list,
		''' so overload resolution here decides which inner transfer runs.
		''' </summary>
		Public Function [Get](remoteFileName As String, localFileName As String) As FtpFile Implements IFtpClient.Get
			Return _baseClient.Get(remoteFileName, localFileName)
		End Function

		Public Function [Get](remoteRoot As String, searchPattern As String, subDirectories As Boolean) As FtpFile() Implements IFtpClient.Get
			Return _baseClient.Get(remoteRoot, searchPattern, subDirectories)
		End Function

		Public Function [Get](remoteRoot As String, searchPattern As String, localRoot As String, subDirectories As Boolean, synchronize As Boolean) As FtpFile() Implements IFtpClient.Get
			Return _baseClient.Get(remoteRoot, searchPattern, localRoot, subDirectories, synchronize)
		End Function

		''' <summary>
		''' The stream is passed as given; the wrapper neither opens, positions nor disposes it,
		''' leaving that to the caller and the inner client.
		''' </summary>
		Public Function [Get](remoteFileName As String, localStream As IO.Stream) As FtpFile Implements IFtpClient.Get
			Return _baseClient.Get(remoteFileName, localStream)
		End Function

		''' <summary>
		''' Put overloads likewise map one-to-one onto the inner client; arrays come back exactly as
		''' the inner client builds them.
		''' </summary>
		Public Function Put(localFiles() As FtpFile, remoteRoot As String, subDirectories As Boolean) As FtpFile() Implements IFtpClient.Put
			Return _baseClient.Put(localFiles, remoteRoot, subDirectories)
		End Function

		Public Function Put(localFileName As String, remoteFileName As String) As FtpFile Implements IFtpClient.Put
			Return _baseClient.Put(localFileName, remoteFileName)
		End Function

		Public Function Put(localRoot As String, searchPattern As String, remoteRoot As String, subDirectories As Boolean, synchronize As Boolean) As FtpFile() Implements IFtpClient.Put
			Return _baseClient.Put(localRoot, searchPattern, remoteRoot, subDirectories, synchronize)
		End Function

		''' <summary>
		''' Same stream handling as the stream Get: the wrapper does not dispose or rewind
		''' localStream.
		''' </summary>
		Public Function Put(localStream As IO.Stream, remoteFileName As String) As FtpFile Implements IFtpClient.Put
			Return _baseClient.Put(localStream, remoteFileName)
		End Function

		''' <summary>
		''' Delete overloads forward unchanged, including the removeEmptyDirectories flag, so every
		''' rule on patterns and empty input is the inner client's.
		''' </summary>
		Public Function Delete(searchPattern As String, subDirectories As Boolean, removeEmptyDirectories As Boolean) As FtpFile() Implements IFtpClient.Delete
			Return _baseClient.Delete(searchPattern, subDirectories, removeEmptyDirectories)
		End Function

		Public Function Delete(remoteRoot As String, remoteFileName As String) As FtpFile Implements IFtpClient.Delete
			Return _baseClient.Delete(remoteRoot, remoteFileName)
		End Function

		Public Function Delete(remoteRoot As String, searchPattern As String, subDirectories As Boolean, removeEmptyDirectories As Boolean) As FtpFile() Implements IFtpClient.Delete
			Return _baseClient.Delete(remoteRoot, searchPattern, subDirectories, removeEmptyDirectories)
		End Function
	End Class
End Namespace
