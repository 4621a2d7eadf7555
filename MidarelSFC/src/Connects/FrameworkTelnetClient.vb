Imports PSC.Framework.Net
Imports PSC.Framework.Net.Telnet


Namespace Connects


  ''' <summary>
  ''' Adapts the PSC Telnet client to IRemoteLoginClient so RemoteLoginFactory can return either
  ''' this or DartSshClient. Every member forwards to the single client made in the constructor.
  ''' </summary>
  Public Class FrameworkTelnetClient
    Implements Midarel.IT.Connects.IRemoteLoginClient


  ''' <summary>
  ''' ReadOnly and set only in the constructor, so Stream, Connected and the timeouts always refer
  ''' to one Telnet instance for the wrapper's whole lifetime.
  ''' </summary>
  Private ReadOnly _baseClient As PSC.Framework.Net.Telnet.Telnet


  Public Sub New()
    ' Until the caller sets them, ConnectTimeout, ReceiveTimeout and Charset hold the base
    ' client's defaults.
    _baseClient = New PSC.Framework.Net.Telnet.Telnet()
  End Sub


  Public Property ConnectTimeout() As Integer Implements Midarel.IT.Connects.IRemoteLoginClient.ConnectTimeout
    Get
      Return _baseClient.ConnectTimeout
    End Get
    Set(ByVal value As Integer)
      _baseClient.ConnectTimeout = value
    End Set
  End Property


  Public Property ReceiveTimeout() As Integer Implements Midarel.IT.Connects.IRemoteLoginClient.ReceiveTimeout
    Get
      Return _baseClient.ReceiveTimeout
    End Get
    Set(ByVal value As Integer)
      _baseClient.ReceiveTimeout = value
    End Set
  End Property


  Public Property Charset() As String Implements Midarel.IT.Connects.IRemoteLoginClient.Charset
    Get
      Return _baseClient.Charset
    End Get
    Set(ByVal value As String)
      _baseClient.Charset = value
    End Set
  End Property


  Public ReadOnly Property Connected() As Boolean Implements Midarel.IT.Connects.IRemoteLoginClient.Connected
    Get
      Return _baseClient.Connected
    End Get
  End Property


  Public ReadOnly Property Stream() As SegmentedStream Implements Midarel.IT.Connects.IRemoteLoginClient.Stream
    Get
      Return _baseClient.Stream
    End Get
  End Property


  Public Function WaitFor(ByVal prompt As String) As String Implements Midarel.IT.Connects.IRemoteLoginClient.WaitFor
    ' The wrapper adds no wait limit of its own. ReceiveTimeout is the only receive setting it
    ' exposes.
    Return _baseClient.WaitFor(prompt)
  End Function


  ''' <summary>
  ''' Shorter Login form. The other overload also takes the strings to wait for before the user name
  ''' and the password are sent.
  ''' </summary>
  Public Sub Login(ByVal server As String, ByVal username As String, ByVal password As String, ByVal commandPrompt As String) Implements Midarel.IT.Connects.IRemoteLoginClient.Login
    _baseClient.Login(server, username, password, commandPrompt)
  End Sub


  Public Sub Login(ByVal server As String, ByVal username As String, ByVal usernameWaitString As String, ByVal password As String, ByVal passwordWaitString As String, ByVal commandPrompt As String) Implements Midarel.IT.Connects.IRemoteLoginClient.Login
    ' The arguments reach the base Login in the same order: server, user name, its wait string,
    ' password, its wait string, then the command prompt.
    _baseClient.Login(server, username, usernameWaitString, password, passwordWaitString, commandPrompt)
  End Sub


  Public Sub Send(ByVal buffer As String) Implements Midarel.IT.Connects.IRemoteLoginClient.Send
    ' The string is forwarded as given. The wrapper appends nothing, so the caller supplies any
    ' line ending it needs.
    _baseClient.Send(buffer)
  End Sub


  Public Sub Close() Implements Midarel.IT.Connects.IRemoteLoginClient.Close
    ' Closes the single base client. The wrapper holds no connection of its own.
    _baseClient.Close()
  End Sub


  End Class

End Namespace
