' Declares the contract for an FTP client. Connection settings (server, timeout, credentials,
' transfer type and charset) are set as properties. Raw commands are then issued through Invoke,
' and files are moved with Get, Put and Delete. Each transfer verb is overloaded for a single
' named file, for a pattern over a directory tree, or for a stream, and the tree forms return
' FtpFile arrays.
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.UI.Forms

Namespace Connects
Public Interface IFtpClient

	Property Server As String
	Property Timeout As Integer
	Property Username As String
	Property Password As String
	Property FileType As FileType
	Property Charset As String
	ReadOnly Property Connected As Boolean

	''' <summary>
	''' Invoke is overloaded by adding a modifier string and then a Boolean, and each form returns
	''' an Invoke value.
	''' </summary>
	Function Invoke(ByVal command As FtpCommand) As Invoke
	Function Invoke(ByVal command As FtpCommand, ByVal modifier As String) As Invoke
	Function Invoke(ByVal command As FtpCommand, ByVal modifier As String, ByVal throwExeption As Boolean) As Invoke
	Sub ApplyExtension()
	Sub Clear()
	Sub Clear(ByVal milliseconds As Integer)
	Sub Close()
	Sub SetDirectory(ByVal remoteDirectory As String)

	''' <summary>
	''' List takes a search pattern and a flag, and its second form also names the path to list.
	''' </summary>
	Function List(ByVal searchPattern As String, ByVal full As Boolean) As Listing
	Function List(ByVal searchPattern As String, ByVal path As String, ByVal full As Boolean) As Listing

	Function [Get](ByVal remoteFileName As String, ByVal localFileName As String) As FtpFile
	Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean) As FtpFile()
	Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal localRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As FtpFile()
	Function [Get](ByVal remoteFileName As String, ByVal localStream As System.IO.Stream) As FtpFile

	Function Put(ByVal localFileName As String, ByVal remoteFileName As String) As FtpFile
	Function Put(ByVal localFiles As FtpFile(), ByVal remoteRoot As String, ByVal subDirectories As Boolean) As FtpFile()
	Function Put(ByVal localRoot As String, ByVal searchPattern As String, ByVal remoteRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As FtpFile()
	Function Put(ByVal localStream As System.IO.Stream, ByVal remoteFileName As String) As FtpFile

	''' <summary>
	''' Delete has pattern forms that return arrays, plus a single-file form that takes a root and a
	''' name and returns one FtpFile.
	''' </summary>
	Function Delete(ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As FtpFile()
	Function Delete(ByVal remoteRoot As String, ByVal remoteFileName As String) As FtpFile
	Function Delete(ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As FtpFile()
End Interface
End Namespace
