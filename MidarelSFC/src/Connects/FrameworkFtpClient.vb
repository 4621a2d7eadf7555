Imports PSC.Framework.Net.Ftp


Namespace Connects


  ''' <summary>
  ''' Adapts the PSC FtpClient to IFtpClient so FtpClientFactory can return either this or
  ''' DartSftpClient. Every member forwards to the single client made in the constructor, so all
  ''' settings and connection state live there.
  ''' </summary>
  Public Class FrameworkFtpClient
    Implements Midarel.IT.Connects.IFtpClient


#Region "Delegate"


    ''' <summary>
    ''' Set once in the constructor and never reassigned, so every member of one wrapper talks to
    ''' the same base client. No member keeps a copy of its own, so each getter returns what the
    ''' base client reports at that moment.
    ''' </summary>
    Private ReadOnly _baseClient As FtpClient


#End Region


    Public Sub New()
      ' Built with the parameterless constructor, so Server, Username, Password, Timeout, FileType
      ' and Charset hold the base client's defaults until a caller sets them.
      _baseClient = New FtpClient()
    End Sub


    Public Property Server() As String Implements Midarel.IT.Connects.IFtpClient.Server
      Get
        Return _baseClient.Server
      End Get
      Set(ByVal value As String)
        ' Passed on unchanged. The wrapper does no checking, so an empty or Nothing value reaches
        ' the base client as is.
        _baseClient.Server = value
      End Set
    End Property


    Public Property Timeout() As Integer Implements Midarel.IT.Connects.IFtpClient.Timeout
      Get
        Return _baseClient.Timeout
      End Get
      Set(ByVal value As Integer)
        ' The unit and range are the base client's. The wrapper neither clamps nor converts the
        ' value.
        _baseClient.Timeout = value
      End Set
    End Property


    Public Property Username() As String Implements Midarel.IT.Connects.IFtpClient.Username
      Get
        Return _baseClient.Username
      End Get
      Set(ByVal value As String)
        _baseClient.Username = value
      End Set
    End Property


    Public Property Password() As String Implements Midarel.IT.Connects.IFtpClient.Password
      Get
        Return _baseClient.Password
      End Get
      Set(ByVal value As String)
        ' Credentials are stored only on the base client, so the wrapper holds no second copy of
        ' the password.
        _baseClient.Password = value
      End Set
    End Property


    ''' <summary>
    ''' The brackets let the member share its name with the FileType type.
    ''' </summary>
    Public Property [FileType]() As PSC.Framework.Net.Ftp.FileType Implements Midarel.IT.Connects.IFtpClient.FileType
      Get
        Return _baseClient.FileType
      End Get
      Set(ByVal value As PSC.Framework.Net.Ftp.FileType)
        _baseClient.FileType = value
      End Set
    End Property


    Public Property Charset() As String Implements Midarel.IT.Connects.IFtpClient.Charset
      Get
        Return _baseClient.Charset
      End Get
      Set(ByVal value As String)
        ' The charset name goes through as given. Whether it is accepted is decided by the base
        ' client.
        _baseClient.Charset = value
      End Set
    End Property


    Public ReadOnly Property Connected() As Boolean Implements Midarel.IT.Connects.IFtpClient.Connected
      Get
        ' There is no setter. Connection state is exposed only as the base client reports it.
        Return _baseClient.Connected
      End Get
    End Property


    ''' <summary>
    ''' The three Invoke overloads map one to one onto the base client's. The shorter ones take
    ''' whatever defaults the base client uses.
    ''' </summary>
    Public Function Invoke(ByVal command As PSC.Framework.Net.Ftp.FtpCommand) As PSC.Framework.Net.Ftp.Invoke Implements Midarel.IT.Connects.IFtpClient.Invoke
      Return _baseClient.Invoke(command)
    End Function


    Public Function Invoke(ByVal command As PSC.Framework.Net.Ftp.FtpCommand, ByVal modifier As String) As PSC.Framework.Net.Ftp.Invoke Implements Midarel.IT.Connects.IFtpClient.Invoke
      Return _baseClient.Invoke(command, modifier)
    End Function


    ''' <summary>
    ''' FtpClientHelper.MakeDirectoryRecursively calls this overload with False for each directory
    ''' prefix. Through this wrapper, that flag is handed straight to the base client's Invoke.
    ''' </summary>
    Public Function Invoke(ByVal command As PSC.Framework.Net.Ftp.FtpCommand, ByVal modifier As String, ByVal throwExeption As Boolean) As PSC.Framework.Net.Ftp.Invoke Implements Midarel.IT.Connects.IFtpClient.Invoke
      Return _baseClient.Invoke(command, modifier, throwExeption)
    End Function


    Public Sub ApplyExtension() Implements Midarel.IT.Connects.IFtpClient.ApplyExtension
      ' Takes no arguments and returns nothing, so any effect stays inside the base client.
      _baseClient.ApplyExtension()
    End Sub


    Public Sub Clear() Implements Midarel.IT.Connects.IFtpClient.Clear
      _baseClient.Clear()
    End Sub


    Public Sub Clear(ByVal milliseconds As Integer) Implements Midarel.IT.Connects.IFtpClient.Clear
      ' The wait in milliseconds is passed unchanged. The parameterless overload above leaves the
      ' choice to the base client.
      _baseClient.Clear(milliseconds)
    End Sub


    ''' <summary>
    ''' Closes the shared base client. The wrapper keeps no connection of its own.
    ''' </summary>
    Public Sub Close() Implements Midarel.IT.Connects.IFtpClient.Close
      _baseClient.Close()
    End Sub


    Public Sub SetDirectory(ByVal remoteDirectory As String) Implements Midarel.IT.Connects.IFtpClient.SetDirectory
      ' MakeDirectoryRecursively calls this with "/" before and after its loop and with each
      ' prefix in between. The remote working directory therefore lives on the base client from
      ' one call to the next.
      _baseClient.SetDirectory(remoteDirectory)
    End Sub


    Public Function List(ByVal searchPattern As String, ByVal full As Boolean) As Listing Implements Midarel.IT.Connects.IFtpClient.List
      ' This form has no path argument, so only the pattern and the full flag are forwarded. The
      ' next overload also passes a path.
      Return _baseClient.List(searchPattern, full)
    End Function


    Public Function List(ByVal searchPattern As String, ByVal path As String, ByVal full As Boolean) As Listing Implements Midarel.IT.Connects.IFtpClient.List
      Return _baseClient.List(searchPattern, path, full)
    End Function


    ''' <summary>
    ''' Get and Put come in two shapes. Single-file forms return one FtpFile. Root-plus-pattern
    ''' forms return an array with one entry per file.
    ''' </summary>
    Public Function [Get](ByVal remoteFileName As String, ByVal localFileName As String) As PSC.Framework.Net.Ftp.FtpFile Implements Midarel.IT.Connects.IFtpClient.Get
      Return _baseClient.Get(remoteFileName, localFileName)
    End Function


    Public Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean) As PSC.Framework.Net.Ftp.FtpFile() Implements Midarel.IT.Connects.IFtpClient.Get
      Return _baseClient.Get(remoteRoot, searchPattern, subDirectories)
    End Function


    Public Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal localRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As PSC.Framework.Net.Ftp.FtpFile() Implements Midarel.IT.Connects.IFtpClient.Get
      ' The synchronize flag and the local root are passed through untouched. The wrapper does no
      ' file-system work of its own.
      Return _baseClient.Get(remoteRoot, searchPattern, localRoot, subDirectories, synchronize)
    End Function


    Public Function [Get](ByVal remoteFileName As String, ByVal localStream As IO.Stream) As PSC.Framework.Net.Ftp.FtpFile Implements Midarel.IT.Connects.IFtpClient.Get
      ' The wrapper neither opens nor closes localStream, so the caller keeps ownership of the
      ' stream and its position.
      Return _baseClient.Get(remoteFileName, localStream)
    End Function


    Public Function Put(ByVal localFiles() As PSC.Framework.Net.Ftp.FtpFile, ByVal remoteRoot As String, ByVal subDirectories As Boolean) As PSC.Framework.Net.Ftp.FtpFile() Implements Midarel.IT.Connects.IFtpClient.Put
      Return _baseClient.Put(localFiles, remoteRoot, subDirectories)
    End Function


    Public Function Put(ByVal localFileName As String, ByVal remoteFileName As String) As PSC.Framework.Net.Ftp.FtpFile Implements Midarel.IT.Connects.IFtpClient.Put
      Return _baseClient.Put(localFileName, remoteFileName)
    End Function


    Public Function Put(ByVal localRoot As String, ByVal searchPattern As String, ByVal remoteRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As PSC.Framework.Net.Ftp.FtpFile() Implements Midarel.IT.Connects.IFtpClient.Put
      ' Mirrors the five-argument Get with local and remote swapped. All arguments keep their
      ' order in the call to the base client.
      Return _baseClient.Put(localRoot, searchPattern, remoteRoot, subDirectories, synchronize)
    End Function


    Public Function Put(ByVal localStream As IO.Stream, ByVal remoteFileName As String) As PSC.Framework.Net.Ftp.FtpFile Implements Midarel.IT.Connects.IFtpClient.Put
      ' As with the stream form of Get, the wrapper never disposes localStream.
      Return _baseClient.Put(localStream, remoteFileName)
    End Function


    ''' <summary>
    ''' Delete has the same two shapes. A pattern, optionally under a root, returns an array. One
    ''' named file under a root returns a single FtpFile.
    ''' </summary>
    Public Function [Delete](ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As PSC.Framework.Net.Ftp.FtpFile() Implements Midarel.IT.Connects.IFtpClient.Delete
      Return _baseClient.Delete(searchPattern, subDirectories, removeEmptyDirectories)
    End Function


    Public Function [Delete](ByVal remoteRoot As String, ByVal remoteFileName As String) As PSC.Framework.Net.Ftp.FtpFile Implements Midarel.IT.Connects.IFtpClient.Delete
      ' Root first, then file name, in the same order the base client's Delete receives them.
      Return _baseClient.Delete(remoteRoot, remoteFileName)
    End Function


    Public Function [Delete](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As PSC.Framework.Net.Ftp.FtpFile() Implements Midarel.IT.Connects.IFtpClient.Delete
      Return _baseClient.Delete(remoteRoot, searchPattern, subDirectories, removeEmptyDirectories)
    End Function


  End Class


End Namespace
