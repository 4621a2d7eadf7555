' Stand-in for PSC.Framework.Net.Telnet.Telnet (outside framework): a Telnet client over TCP that logs in by answering text prompts; every option the server offers is refused.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Namespace Net.Telnet

    Public Class Telnet

        Private Const DefaultPort As Integer = 23
        Private Const DefaultUsernamePrompt As String = "login:"
        Private Const DefaultPasswordPrompt As String = "Password:"

        Private _client As TcpClient
        Private _protocol As TelnetProtocolStream
        Private _stream As SegmentedStream
        Private _encoding As Encoding = Encoding.ASCII

        ''' <summary>Time limit of connecting, in milliseconds.</summary>
        Public Property ConnectTimeout As Integer = 30000
        ''' <summary>Time limit of waiting for text, in milliseconds.</summary>
        Public Property ReceiveTimeout As Integer = 30000

        ''' <summary>Charset of the text sent and received.</summary>
        Public Property Charset As String
            Get
                Return _encoding.WebName
            End Get
            Set(value As String)
                _encoding = Encoding.GetEncoding(value)
                If _stream IsNot Nothing Then _stream.Encoding = _encoding
            End Set
        End Property

        ''' <summary>True until the connection is closed, by Close or by the server.</summary>
        Public ReadOnly Property Connected As Boolean
            Get
                If _client Is Nothing OrElse Not _client.Connected Then Return False
                Dim socket As Socket = _client.Client
                Return Not (socket.Poll(0, SelectMode.SelectRead) AndAlso socket.Available = 0)
            End Get
        End Property

        ''' <summary>The text the server sends (Nothing before Login).</summary>
        Public ReadOnly Property Stream As SegmentedStream
            Get
                Return _stream
            End Get
        End Property

        Public Sub Login(server As String, username As String, password As String, commandPrompt As String)
            Login(server, username, DefaultUsernamePrompt, password, DefaultPasswordPrompt, commandPrompt)
        End Sub

        ''' <summary>
        ''' Connects to server ("host:port" for a port other than 23), answers the user name and
        ''' password prompts (a step is left out when its prompt is empty) and waits for commandPrompt.
        ''' </summary>
        Public Sub Login(server As String, username As String, usernameWaitString As String, password As String, passwordWaitString As String, commandPrompt As String)
            Connect(server)
            If Not String.IsNullOrEmpty(usernameWaitString) Then
                WaitFor(usernameWaitString)
                Send(username & vbCrLf)
            End If
            If Not String.IsNullOrEmpty(passwordWaitString) Then
                WaitFor(passwordWaitString)
                Send(password & vbCrLf)
            End If
            If Not String.IsNullOrEmpty(commandPrompt) Then WaitFor(commandPrompt)
        End Sub

        ''' <summary>Sends buffer as it is (the caller adds the line end).</summary>
        Public Sub Send(buffer As String)
            If _protocol Is Nothing Then Throw New InvalidOperationException("Not connected.")
            Dim bytes As Byte() = _encoding.GetBytes(buffer)
            _protocol.Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>
        ''' Reads until prompt has come and returns the text up to and including it (what follows
        ''' stays for the next read). Throws TimeoutException after ReceiveTimeout.
        ''' </summary>
        Public Function WaitFor(prompt As String) As String
            If _stream Is Nothing Then Throw New InvalidOperationException("Not connected.")
            Dim text As New StringBuilder()
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Do
                Dim index As Integer = text.ToString().IndexOf(prompt, StringComparison.Ordinal)
                If index >= 0 Then
                    Dim all As String = text.ToString()
                    _stream.Unread(all.Substring(index + prompt.Length))
                    Return all.Substring(0, index + prompt.Length)
                End If
                Dim remaining As Long = ReceiveTimeout - watch.ElapsedMilliseconds
                If remaining <= 0 Then Throw New TimeoutException(TimeoutMessage(prompt, text.ToString()))
                _client.ReceiveTimeout = CInt(remaining)
                Try
                    text.Append(_stream.Read())
                Catch ex As IOException When TypeOf ex.InnerException Is SocketException
                    Throw New TimeoutException(TimeoutMessage(prompt, text.ToString()), ex)
                End Try
            Loop
        End Function

        Public Sub Close()
            If _client IsNot Nothing Then _client.Close()
            _client = Nothing
            _protocol = Nothing
            _stream = Nothing
        End Sub

        Private Sub Connect(server As String)
            Close()
            Dim host As String = server
            Dim port As Integer = DefaultPort
            Dim colon As Integer = server.LastIndexOf(":"c)
            If colon > 0 AndAlso server.IndexOf(":"c) = colon Then
                host = server.Substring(0, colon)
                port = Integer.Parse(server.Substring(colon + 1))
            End If
            Dim client As New TcpClient()
            Dim result As IAsyncResult = client.BeginConnect(host, port, Nothing, Nothing)
            If Not result.AsyncWaitHandle.WaitOne(ConnectTimeout) Then
                client.Close()
                Throw New TimeoutException(String.Format("No Telnet connection to {0}:{1} within {2} ms.", host, port, ConnectTimeout))
            End If
            client.EndConnect(result)
            client.ReceiveTimeout = ReceiveTimeout
            _client = client
            _protocol = New TelnetProtocolStream(client.GetStream())
            _stream = New SegmentedStream(_protocol, _encoding)
        End Sub

        Private Shared Function TimeoutMessage(prompt As String, received As String) As String
            Return String.Format("""{0}"" was not received in time. Received: {1}", prompt, received)
        End Function

        ''' <summary>
        ''' The data of a Telnet connection without its commands: option requests are answered
        ''' with a refusal (DO gets WONT, WILL gets DONT), sub-negotiations are dropped, and 255 in
        ''' the data is doubled on the wire.
        ''' </summary>
        Private Class TelnetProtocolStream
            Inherits IO.Stream

            Private Const IAC As Byte = 255
            Private Const DONT As Byte = 254
            Private Const [DO] As Byte = 253
            Private Const WONT As Byte = 252
            Private Const WILL As Byte = 251
            Private Const SB As Byte = 250
            Private Const SE As Byte = 240

            Private ReadOnly _inner As NetworkStream
            ' 0 = data, 1 = after IAC, 2 = after IAC DO/DONT/WILL/WONT, 3 = in a sub-negotiation, 4 = IAC in a sub-negotiation
            Private _state As Integer
            Private _verb As Byte

            Public Sub New(inner As NetworkStream)
                _inner = inner
            End Sub

            Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
                Dim raw(count - 1) As Byte
                Do
                    Dim n As Integer = _inner.Read(raw, 0, count)
                    If n = 0 Then Return 0
                    Dim written As Integer = 0
                    For i As Integer = 0 To n - 1
                        Dim b As Byte = raw(i)
                        Select Case _state
                            Case 0
                                If b = IAC Then
                                    _state = 1
                                Else
                                    buffer(offset + written) = b
                                    written += 1
                                End If
                            Case 1
                                Select Case b
                                    Case IAC
                                        buffer(offset + written) = IAC
                                        written += 1
                                        _state = 0
                                    Case [DO], DONT, WILL, WONT
                                        _verb = b
                                        _state = 2
                                    Case SB
                                        _state = 3
                                    Case Else
                                        _state = 0
                                End Select
                            Case 2
                                If _verb = [DO] Then _inner.Write({IAC, WONT, b}, 0, 3)
                                If _verb = WILL Then _inner.Write({IAC, DONT, b}, 0, 3)
                                _state = 0
                            Case 3
                                If b = IAC Then _state = 4
                            Case 4
                                _state = If(b = SE, 0, 3)
                        End Select
                    Next
                    If written > 0 Then Return written
                Loop
            End Function

            Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
                Dim escaped As New List(Of Byte)(count)
                For i As Integer = offset To offset + count - 1
                    escaped.Add(buffer(i))
                    If buffer(i) = IAC Then escaped.Add(IAC)
                Next
                _inner.Write(escaped.ToArray(), 0, escaped.Count)
            End Sub

            Public Overrides ReadOnly Property CanRead As Boolean = True
            Public Overrides ReadOnly Property CanWrite As Boolean = True
            Public Overrides ReadOnly Property CanSeek As Boolean = False
            Public Overrides ReadOnly Property Length As Long
                Get
                    Throw New NotSupportedException()
                End Get
            End Property
            Public Overrides Property Position As Long
                Get
                    Throw New NotSupportedException()
                End Get
                Set(value As Long)
                    Throw New NotSupportedException()
                End Set
            End Property
            Public Overrides Sub Flush()
            End Sub
            Public Overrides Function Seek(offset As Long, origin As IO.SeekOrigin) As Long
                Throw New NotSupportedException()
            End Function
            Public Overrides Sub SetLength(value As Long)
                Throw New NotSupportedException()
            End Sub
        End Class

    End Class

End Namespace
