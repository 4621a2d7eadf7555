' Stand-in for one login on the controller's Telnet console, shaped by the client that drives it:
' Midarel.IT's CommandManager logs in with "login <pass> <prompt>" (waits for "word :", sends the password,
' waits for the prompt) or "login <user> <pass> <prompt>", sends each other script Request + CR
' (BACnetCommandManager: CRLF) and waits for the step's Response; the replies are read by the programs'
' ProxyInvoker (get_rom_version: a "<VERSION> v" line; network_status: "Network Mask" and "Default
' Gateway" lines). The text is euc-jp, as the client's Charset says.
Imports System.Net.Sockets
Imports System.Text

Public Class TelnetSession

	Private Const Iac As Integer = 255
	Private Const SubnegotiationBegin As Integer = 250
	Private Const SubnegotiationEnd As Integer = 240
	Private Const NewLine As String = ControlChars.CrLf

	Private Shared ReadOnly Charset As Encoding = Encoding.GetEncoding("euc-jp")

	Private ReadOnly _service As TelnetService
	Private ReadOnly _client As TcpClient
	Private _stream As NetworkStream
	' Set after a CR, so that the LF or NUL of a CRLF / CR NUL pair does not end a second line.
	Private _afterCr As Boolean

	Public Sub New(ByVal service As TelnetService, ByVal client As TcpClient)
		_service = service
		_client = client
	End Sub

	Public Sub Run()
		Try
			_stream = _client.GetStream()
			If Not LogIn() Then
				Return
			End If
			Do
				Dim line As String = ReadLine()
				If line Is Nothing Then
					Return
				End If
				If Not Execute(line.Trim()) Then
					Return
				End If
				Write(_service.Prompt)
			Loop
		Catch ex As IO.IOException
		Catch ex As SocketException
		Catch ex As ObjectDisposedException
		Finally
			_service.Remove(_client)
		End Try
	End Sub

	''' <summary>A wrong user or password ends the connection, so the client's wait fails at once.</summary>
	Private Function LogIn() As Boolean
		Dim user As String = String.Empty
		If Not String.IsNullOrEmpty(_service.User) Then
			Write("login: ")
			user = ReadLine()
		End If
		Write("Password : ")
		Dim password As String = ReadLine()
		If user Is Nothing OrElse password Is Nothing Then
			Return False
		End If
		If user <> _service.User OrElse password <> _service.Password Then
			Write(NewLine & "Login incorrect" & NewLine)
			Return False
		End If
		Write(NewLine & _service.Prompt)
		Return True
	End Function

	''' <summary>One reply per command line. False ends the session.</summary>
	Private Function Execute(ByVal line As String) As Boolean
		Dim words As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
		If words.Length = 0 Then
			Return True
		End If
		Select Case words(0).ToLowerInvariant()
			Case "version"
				WriteFile(ControllerDisk.RomVersionFile)
			Case "network"
				Write(String.Format("Network Mask    : {0}{1}", _service.Disk.GetInterfaceValue("NETMASK", String.Empty), NewLine))
				Write(String.Format("Default Gateway : {0}{1}", _service.Disk.GetInterfaceValue("GATEWAY", String.Empty), NewLine))
			Case "cat"
				For i As Integer = 1 To words.Length - 1
					WriteFile(words(i))
				Next
			Case "reboot"
				' No reply: the connection just drops, so that a client that waits for the drop
				' (telnet noneresponsereboot) sees it at once rather than unread text first.
				_service.Reboot()
				Return False
			Case "exit", "logout"
				Return False
			Case Else
				Write(words(0) & ": command not found" & NewLine)
		End Select
		Return True
	End Function

	''' <summary>A disk file as it is, with bare LFs sent as CRLF.</summary>
	Private Sub WriteFile(ByVal path As String)
		Dim file As String = _service.Disk.GetFile(path)
		If file Is Nothing Then
			Write(String.Format("{0}: No such file or directory{1}", path, NewLine))
			Return
		End If
		Dim text As String = Charset.GetString(IO.File.ReadAllBytes(file)).Replace(ControlChars.CrLf, ControlChars.Lf).Replace(ControlChars.Lf, NewLine)
		If text.Length > 0 AndAlso Not text.EndsWith(NewLine) Then
			text &= NewLine
		End If
		Write(text)
	End Sub

	Private Sub Write(ByVal text As String)
		Dim bytes As Byte() = Charset.GetBytes(text)
		_stream.Write(bytes, 0, bytes.Length)
		_stream.Flush()
	End Sub

	''' <summary>
	''' The next line without its end (CR, LF, CRLF or CR NUL), with Telnet commands (IAC ...)
	''' left out; the console negotiates nothing. Nothing when the connection has ended.
	''' </summary>
	Private Function ReadLine() As String
		Dim line As New List(Of Byte)()
		Do
			Dim b As Integer = _stream.ReadByte()
			If b < 0 Then
				Return Nothing
			End If
			If b = Iac Then
				Dim command As Integer = _stream.ReadByte()
				If command = Iac Then
					line.Add(CByte(Iac))
				ElseIf command = SubnegotiationBegin Then
					Do
						b = _stream.ReadByte()
						If b = Iac Then
							b = _stream.ReadByte()
						End If
					Loop Until b = SubnegotiationEnd OrElse b < 0
				ElseIf command >= 251 Then
					' WILL, WONT, DO, DONT carry one option byte.
					_stream.ReadByte()
				End If
				Continue Do
			End If
			Dim afterCr As Boolean = _afterCr
			_afterCr = (b = 13)
			If b = 13 Then
				Exit Do
			ElseIf b = 10 OrElse b = 0 Then
				If afterCr Then
					Continue Do
				End If
				If b = 10 Then
					Exit Do
				End If
			Else
				line.Add(CByte(b))
			End If
		Loop
		Return Charset.GetString(line.ToArray())
	End Function

End Class
