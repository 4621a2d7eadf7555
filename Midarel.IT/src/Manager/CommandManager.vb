' Runs scripted maintenance steps against a server. Load reads a Command definition from the
' Script path, as plain XML or in encrypted form, and Execute then picks the device script for the
' server's system and server type and walks its actions in order. Each action uses Ping, FTP or
' Telnet, runs an external process, or does internal bookkeeping, and collects its results into an
' argument list that is handed to the invoker under the action's Identifier. FTP and Telnet
' clients opened by a login action stay open for later actions in the same run and are closed in
' the final cleanup. Progress, state and per-action events are raised throughout, marshalled
' through SynchronizingObject when one is set.
Imports System.Object
Imports System.diagnostics
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Threading
Imports System.Xml.Serialization
Imports PSC.Framework.Common
Imports PSC.Framework.Net
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.Net.Sockets
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Serialization
Imports PSC.Framework.Security.Cryptography
Imports PSC.Framework.Util
Imports PSC.Framework.Trace
Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.Manager
Imports Midarel.IT.Connects
Imports ServerEntity = Midarel.Entity.ServerEntity

Namespace Manager
	Public Class CommandManager
	
		''' <summary>
		''' When set, the events raised by the On... methods are delivered through this object
		''' instead of on the calling thread. Action-execution events wait for the handler; the
		''' others are queued with BeginInvoke.
		''' </summary>
		Private _synchronizingObject As ComponentModel.ISynchronizeInvoke
		''' <summary>
		''' Resolved once per instance from the app path and the Script setting. Its extension
		''' decides whether Load and Save use plain XML or the encrypted form.
		''' </summary>
		Private _path As String = IO.Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Script"))
		
		''' <summary>
		''' Local folder used by FTP get and put when the request names a plain file, so set it
		''' before Execute.
		''' </summary>
		Private _workDirectory As String
		''' <summary>
		''' Script definition filled by Load. Execute reads it, so Load must run first.
		''' </summary>
		Private _command As Command
		Private _invoker As AbstractInvoker
		''' <summary>
		''' Maps an action's Progress key to the text shown with progress. Execute also reads the
		''' Complete key on every successful run, so this must be assigned before Execute.
		''' </summary>
		Private _messages As Dictionary(Of String, String)
		''' <summary>
		''' Only set by the two-argument constructor. The command service needs it, and Execute
		''' disposes it when the run ends.
		''' </summary>
		Private _process As AbstractProcessManager
		
		''' <summary>
		''' Second destination for TraceWrite, named in the constructor.
		''' </summary>
		Private _trace As New LogWriter()
		
		Public Property SynchronizingObject() As ComponentModel.ISynchronizeInvoke
			Get
				Return _synchronizingObject
			End Get
			Set(ByVal value As ComponentModel.ISynchronizeInvoke)
				_synchronizingObject = value
			End Set
		End Property
		
		Public Property WorkDirectory() As String
			Get
				Return _workDirectory
			End Get
			Set(ByVal value As String)
				_workDirectory = value
			End Set
		End Property
		
		Public Property Messages() As Dictionary(Of String, String)
			Get
				Return _messages
			End Get
			Set(ByVal value As Dictionary(Of String, String))
				_messages = value
			End Set
		End Property
		
		#Region " Event "
		
		''' <summary>
		''' Backing delegates for the custom events. The On... methods below read them directly and
		''' skip raising when they are Nothing.
		''' </summary>
		Private _processStateChanged As ProcessStateChangedEventHandler
		Private _progressChanged As ProgressChangedEventHandler
		Private _statusChanged As StatusChangedEventHandler
		Private _actionExecution As ActionExecutionEventHandler
		
		Public Custom Event ProcessStateChanged As ProcessStateChangedEventHandler
			AddHandler(ByVal value As ProcessStateChangedEventHandler)
				_processStateChanged = CType([Delegate].Combine(_processStateChanged, value), ProcessStateChangedEventHandler)
			End AddHandler
			RemoveHandler(ByVal value As ProcessStateChangedEventHandler)
				_processStateChanged = CType([Delegate].Remove(_processStateChanged, value), ProcessStateChangedEventHandler)
			End RemoveHandler
			RaiseEvent(ByVal sender As Object, ByVal e As ProcessStateChangedEventArgs)
				If _processStateChanged IsNot Nothing Then
					_processStateChanged.Invoke(sender, e)
				End If
			End RaiseEvent
		End Event
		
		Public Custom Event ProgressChanged As ProgressChangedEventHandler
			AddHandler(ByVal value As ProgressChangedEventHandler)
				_progressChanged = CType([Delegate].Combine(_progressChanged, value), ProgressChangedEventHandler)
			End AddHandler
			RemoveHandler(ByVal value As ProgressChangedEventHandler)
				_progressChanged = CType([Delegate].Remove(_progressChanged, value), ProgressChangedEventHandler)
			End RemoveHandler
			RaiseEvent(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
				If _progressChanged IsNot Nothing Then
					_progressChanged.Invoke(sender, e)
				End If
			End RaiseEvent
		End Event
		
		Public Custom Event StatusChanged As StatusChangedEventHandler
			AddHandler(ByVal value As StatusChangedEventHandler)
				_statusChanged = CType([Delegate].Combine(_statusChanged, value), StatusChangedEventHandler)
			End AddHandler
			RemoveHandler(ByVal value As StatusChangedEventHandler)
				_statusChanged = CType([Delegate].Remove(_statusChanged, value), StatusChangedEventHandler)
			End RemoveHandler
			RaiseEvent(ByVal sender As Object, ByVal e As Scripts.StatusChangedEventArgs)
				If _statusChanged IsNot Nothing Then
					_statusChanged.Invoke(sender, e)
				End If
			End RaiseEvent
		End Event
		
		Public Custom Event ActionExecution As ActionExecutionEventHandler
			AddHandler(ByVal value As ActionExecutionEventHandler)
				_actionExecution = CType([Delegate].Combine(_actionExecution, value), ActionExecutionEventHandler)
			End AddHandler
			RemoveHandler(ByVal value As ActionExecutionEventHandler)
				_actionExecution = CType([Delegate].Remove(_actionExecution, value), ActionExecutionEventHandler)
			End RemoveHandler
			RaiseEvent(ByVal sender As Object, ByVal e As Scripts.ActionExecutionEventArgs)
				If _actionExecution IsNot Nothing Then
					_actionExecution.Invoke(sender, e)
				End If
			End RaiseEvent
		End Event
		
		#End Region
		
		''' <summary>
		''' Loads the invoker immediately, so it is ready before any action names an Identifier.
		''' </summary>
		Public Sub New(ByVal invoker As AbstractInvoker)
			_trace.Name = "debug"
			_invoker = invoker
			_invoker.Load()
		End Sub
		
		Public Sub New(ByVal invoker As AbstractInvoker, ByVal process As AbstractProcessManager)
			Me.New(invoker)
			_process = process
		End Sub
		
		''' <summary>
		''' A path ending in .xml is deserialized directly. Any other path is read whole, decrypted
		''' with RijndaelManager into memory, and the decrypted bytes are deserialized, matching
		''' what Save writes to the same path.
		''' </summary>
		Public Sub Load()
			If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
				
				Dim serializer As New XmlFileSerializer(Of Command)()
				_command = serializer.Deserialize(_path)
			Else
				Using fa As New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
					Using ms As New MemoryStream()
						' Sized to the whole file so a single Read takes all bytes. VB array
						' bounds are inclusive, hence Length - 1.
						Dim bytes(fa.Length - 1) As Byte
						fa.Read(bytes, 0, bytes.Length)
						
						Dim m As New RijndaelManager()
						m.Decrypt(ms, bytes, "<encryption-password>")
						
						Using dms As New MemoryStream(ms.ToArray())
							Dim serializer As New XmlFileSerializer(Of Command)()
							_command = serializer.Deserialize(dms)
						End Using
					End Using
				End Using
			End If
		End Sub
		
		''' <summary>
		''' Mirrors Load: creates the folder if needed, then writes plain XML for an .xml path, or
		''' serializes to memory and writes the encrypted bytes otherwise.
		''' </summary>
		Public Sub Save()
			Dim dir As String = IO.Path.GetDirectoryName(_path)
			If Not IO.Directory.Exists(dir) Then
				IO.Directory.CreateDirectory(dir)
			End If
			
			If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
				
				Dim serializer As New XmlFileSerializer(Of Command)()
				serializer.Serialize(_path, _command)
			Else
				' FileMode.Create replaces any existing file.
				Using fa As New FileStream(_path, FileMode.Create)
					Using ms As New MemoryStream()
						Dim serializer As New XmlFileSerializer(Of Command)()
						serializer.Serialize(ms, _command)
						
						Dim m As New RijndaelManager()
						m.Encrypt(fa, ms.ToArray(), "<encryption-password>")
					End Using
				End Using
			End If
		End Sub
		
		''' <summary>
		''' operation indexes the device's ScriptCollection. Each action must complete or carry
		''' IgnoreException, otherwise a ScriptException stops the run. Any exception escaping the
		''' loop is logged, reported as ProcessState.Failure and rethrown, and the clients and
		''' process are closed in Finally either way.
		''' </summary>
		Public Sub Execute(ByVal operation As Integer, ByVal server As ServerEntity)
			Dim ping As New PSC.Framework.Net.Sockets.Ping()
			' Shared across actions: a login action creates the client and later actions in the
			' same run reuse it.
			Dim ftp As IFtpClient = Nothing
			Dim telnet As IRemoteLoginClient = Nothing
			
			Try
				Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
				Dim actionCollection As ActionCollection = device.ScriptCollection(operation).ActionCollection
				
				For i As Integer = 0 To actionCollection.Count - 1
					
					Dim action As ActionEntity = actionCollection(i)
					If Not String.IsNullOrEmpty(action.Progress) AndAlso _messages.ContainsKey(action.Progress) Then
						' Percentage before the action starts: with 4 actions, i = 1 gives 1 / 4 *
						' 100 = 25.
						OnProgressChange(Convert.ToInt32(i / actionCollection.Count * 100), _messages(action.Progress))
					End If
					Dim retry As Integer = action.Retry
					' A negative Retry means up to 255 retries. The loops below run while retry >=
					' 0, so Retry = 2 allows three attempts (at 2, 1 and 0).
					If retry < 0 Then
						retry = Byte.MaxValue
					End If
					Dim isComplete As Boolean = False
					' Results collected for the invoker, starting with the server; each service
					' appends its own values after it.
					Dim arguments As New List(Of Object)
					arguments.Add(server)
					
					Select Case action.Service
						' ========== Ping通信 ==========
					Case Scripts.Service.Ping
						' Response selects the expected outcome. An empty one defaults to true,
						' and that default is written back into the action.
						If String.IsNullOrEmpty(action.Response) Then
							action.Response = "true"
						End If
						Do
							Try
								' Completes only when the ping succeeds and true is expected; an
								' unsuccessful status without an exception just uses up a retry.
								If ping.Send(server.Address).Status = IPStatus.Success AndAlso action.Response.ToLower() = "true" Then
									isComplete = True
								End If
								
							Catch ex As Exception
								If Not action.IgnoreException Then
									OnActionExecution(server, action, ex)
								End If
								' With Response false, only an exception from Send counts as the
								' expected outcome.
								If action.Response.ToLower() = "false" Then
									isComplete = True
								End If
							End Try
							
							retry -= 1
						Loop While Not isComplete AndAlso retry >= 0
						
						' Raised after the retries whether or not the step completed; failed
						' attempts were already reported with their exception.
						OnActionExecution(server, action, Nothing)
						
						' ========== FTP通信 ==========
					Case Scripts.Service.FTP
						' Request is split into tokens: the first is the verb and the rest are its
						' operands, which each verb reads at fixed positions.
						Dim values As String() = PSC.Framework.Util.StringUtils.SplitData(action.Request)
						
						Do
							Try
								If values(0).ToLower() = "login" Then
									' Login must come before any other FTP verb in the script,
									' since the others use this client.
									ftp = FtpClientFactory.Create(server)
									ftp.Timeout = 60000
									ftp.Server = server.Address
									ftp.Username = values(1)
									ftp.Password = values(2)
									ftp.FileType = FileType.Ascii
									' Throws if the system and server type have no settings or no
									' charset, which fails this attempt.
									ftp.Charset = GetFileSystemCharset(server.SystemType, server.ServerType)
									ftp.Invoke(FtpCommand.Stat, "", False)
									ftp.ApplyExtension()
									ftp.Clear(5000)
								ElseIf values(0).ToLower() = "logoff" Then
									If ftp.Connected Then
										ftp.Close()
									End If
								ElseIf values(0).ToLower() = "cd" Then
									ftp.SetDirectory(values(1))
								ElseIf values(0).ToLower() = "get" Then
									' A pattern containing * fetches several files into the work
									' directory. A lone * means no filter; anything else is passed
									' as given.
									If values(2).IndexOf("*") > -1 Then
										Dim delimiter As String = String.Empty
										If values(2) <> "*" Then
											delimiter = values(2)
										End If
										Dim ftps As FtpFile() = ftp.Get(values(1), delimiter, _
										                                _workDirectory, _
										                                True, False)
										arguments.Add(ftps)
									ElseIf String.Equals(values(2), "?MEMORY", StringComparison.InvariantCultureIgnoreCase) Then
										For j As Integer = 3 To values.Length - 1
											arguments.Add(values(j))
										Next
										Dim delimiters As String() = values(1).Split(";"c)
										Dim fromDirectories As New List(Of String)()
										Dim delimiter As New List(Of String)()
										
										' *がどの位置にあるかを取得します。
										For Each d As String In delimiters
											Dim fromDirectory As String = d.Substring(d.IndexOf("/"), d.LastIndexOf("/") - d.IndexOf("/") + 1)
											fromDirectories.Add(fromDirectory)
											If d.IndexOf("*") > -1 AndAlso d.IndexOf("*") <> d.Length - 1 Then
												delimiter.Add(d.Substring(d.IndexOf("*")))
											Else
												delimiter.Add(String.Empty)
											End If
										Next

										For j As Integer = 0 To fromDirectories.Count - 1
											' For ACT3 and AM3 the directory is entered first. A
											' reply other than 250 skips that directory without
											' adding a result or event.
											Select Case server.SystemType
												Case SystemTypes.ACT3, SystemTypes.AM3
													Dim invoke As Invoke = ftp.Invoke(FtpCommand.ChangeDirectory, fromDirectories(j), False)
													If invoke.Response.Code <> 250 Then
														Continue For
													End If
											End Select
											Dim ftps As FtpFile() = ftp.Get(fromDirectories(j), delimiter(j), False)
											arguments.Add(ftps)
											
											' A copy carries the directory and filter as its
											' Request, so the event shows which part ran without
											' changing the script's action.
											Dim act As ActionEntity = action.Clone()
											act.Request = fromDirectories(j) & " " & delimiter(j)
											OnActionExecution(server, act, Nothing)
										Next
									Else
										Dim filePath As String = String.Empty
										' ?TEMPORARY fetches into a new temp file; otherwise the
										' name is taken relative to the work directory.
										If String.Equals(values(2), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
											filePath = IO.Path.GetTempFileName()
										Else
											
											filePath = _workDirectory & "\" & values(2)
										End If
										Dim ftps As FtpFile = ftp.Get(values(1), filePath)
										arguments.Add(ftps)
									End If
								ElseIf values(0).ToLower() = "put" Then
									Dim filePath As String = String.Empty
									' Same local path rule as get, but with the local name first
									' and the remote path second.
									If String.Equals(values(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
										filePath = IO.Path.GetTempFileName()
									Else
										
										filePath = _workDirectory & "\" & values(1)
									End If
									Dim ftps As FtpFile = ftp.Put(filePath, values(2))
									arguments.Add(ftps)
								ElseIf values(0).ToLower() = "mkdir" Then
									' Creates each ;-separated directory in turn.
									For Each delimiter As String In values(1).Split(";"c)
										Dim ftps As Invoke = ftp.Invoke(FtpCommand.CreateDirectory, delimiter, False)
										If ftps.Response.Code <> 257 Then
										End If
									Next
								ElseIf values(0).ToLower() = "delete" Then
									Dim deletedFtpFiles As New List(Of FtpFile)()
									Dim results As String() = values(1).Split(";"c)
									' Sorted then reversed, so longer paths under a shared prefix
									' come first: /a/b is deleted before /a.
									Array.Sort(results)
									Array.Reverse(results)

									For Each result As String In results
										deletedFtpFiles.AddRange(ftp.Delete(result, String.Empty, True, True))

										' 実行イベントの発行
										Dim action2 As ActionEntity = action.Clone()
										action2.Request = result
										OnActionExecution(server, action2, Nothing)
									Next
								ElseIf values(0).ToLower() = "list" Then
									' ACT3 and AM3 need the directory entered before it is listed.
									Select Case server.SystemType
										Case SystemTypes.ACT3, SystemTypes.AM3
											ftp.SetDirectory(values(1))
									End Select
									Dim listing As Listing = ftp.List(values(1), True)
									arguments.Add(listing)
									' Operands after the path are passed through to the invoker
									' after the listing.
									For j As Integer = 2 To values.Length - 1
										arguments.Add(values(j))
									Next
								ElseIf values(0).ToLower() = "timeout" Then
									Dim timeout As Integer = 0
									If Integer.TryParse(values(1), timeout) Then
										' Given in seconds, so 30 becomes 30000 ms. A non-numeric
										' value leaves the timeout unchanged.
										ftp.Timeout = timeout * 1000
									End If
								End If
								
								' Reached for any verb that did not throw, including unrecognised
								' ones.
								isComplete = True
							Catch ex As Exception
								If Not action.IgnoreException Then
									OnActionExecution(server, action, ex)
								End If
							End Try
							
							retry -= 1
						Loop While Not isComplete AndAlso retry >= 0
						
						OnActionExecution(server, action, Nothing)
						
						' ========== Telnet通信 ==========
					Case Scripts.Service.Telnet
						Dim values As String() = PSC.Framework.Util.StringUtils.SplitData(action.Request)
						
						Dim response As String = String.Empty
						Do
							' Cleared on each attempt, so only the last attempt's text is passed
							' on.
							response = String.Empty
							Try
								If values(0).ToLower() = "login" Then
									telnet = RemoteLoginFactory.Create(server)
									telnet.ConnectTimeout = 30000
									telnet.ReceiveTimeout = 180000
									telnet.Charset = "euc-jp"
									' Four or more tokens use the three-operand login. With fewer,
									' values(1) and values(2) go to the longer overload together
									' with the literal word :.
									If values.Length >= 4 Then
										telnet.Login(server.Address, values(1), values(2), values(3))
									Else
										telnet.Login(server.Address, String.Empty, String.Empty, values(1), "word :", values(2))
									End If
								ElseIf values(0).ToLower() = "logoff" Then
									If telnet.Connected Then
										telnet.Close()
									End If
								Else
									' Any request other than login or logoff is sent as the whole
									' Request line followed by CR. Response is the text to wait
									' for; without one, the first text the device sends back is
									' taken.
									telnet.Send(action.Request & Chr(13))
									If Not String.IsNullOrEmpty(action.Response) Then
										response &= telnet.WaitFor(action.Response)
									Else
										While response.Length = 0
											response &= telnet.Stream.Read()
										End While
										
									End If
								End If
								
								isComplete = True
								' Added only on the successful attempt, so each completed Telnet
								' action adds exactly one entry; login and logoff add an empty
								' string.
								arguments.Add(response)
							Catch ex As Exception
								If Not action.IgnoreException Then
									OnActionExecution(server, action, ex)
								End If
							End Try
							
							retry -= 1
						Loop While Not isComplete AndAlso retry >= 0
						
						OnActionExecution(server, action, Nothing)
						
						' ========== コマンド実行 ==========
					Case Scripts.Service.Comand
						' No retry loop here. The process manager gets the arguments collected so
						' far, which is just the server.
						Try
							_process.Execute(server, action, arguments)
							isComplete = True
						Catch ex As Exception
							If Not action.IgnoreException Then
								OnActionExecution(server, action, ex)
							End If
						End Try
						
						OnActionExecution(server, action, Nothing)
						
						' ========== 内部処理 ==========
					Case Scripts.Service.Internal
						' Internal verbs do no I/O apart from the telnet subcommands. They prepare
						' arguments for the invoker, and Exit Select jumps straight to the
						' Identifier call.
						Dim values As String() = PSC.Framework.Util.StringUtils.SplitData(action.Request)
						Try
							
							If values(0).ToLower() = "ftp" Then
								isComplete = True
								' Hands the FTP client from an earlier login to the invoker,
								' followed by the action and the remaining tokens.
								arguments.Add(ftp)
								arguments.Add(action)
								For j As Integer = 1 To values.Length - 1
									arguments.Add(values(j))
								Next
								OnActionExecution(server, action, Nothing)
								Exit Select
								
							ElseIf values(0).ToLower() = "telnet" Then
								If values(1).ToLower() = "timeout" Then
									Dim timeout As Integer = 0
									' A non-numeric value exits with isComplete still False, which
									' throws ScriptException unless IgnoreException is set.
									If Not Integer.TryParse(values(2), timeout) Then
										Exit Select
									End If
									' Used as given, unlike the FTP timeout, which is scaled from
									' seconds.
									telnet.ReceiveTimeout = timeout
									isComplete = True
									OnActionExecution(server, action, Nothing)
									Exit Select
								ElseIf values(1).ToLower() = "noneresponsereboot" Then
									' Sends the command, then polls every 500 ms until the
									' connection drops or ConnectTimeout elapses; with the login's
									' 30000 that is at most about 30 s. The step completes either
									' way.
									telnet.Send(values(2) & Chr(13))
									
									Dim watch As New Stopwatch()
									watch.Start()
									While telnet.Connected
										Thread.Sleep(500)
										If Not telnet.ConnectTimeout > watch.ElapsedMilliseconds Then
											Exit While
										End If
									End While
									isComplete = True
									watch.Stop()
									OnActionExecution(server, action, Nothing)
									Exit Select
								ElseIf values(1).ToLower() = "checkresponse" Then
									' {\quot} in the script stands for a double quote in the sent
									' line.
									Dim request As String = values(2).Replace("{\quot}", """")
									Do
										Try
											telnet.Send(request & Chr(13))
											Dim responces As String = telnet.WaitFor(action.Response)
											' Checks case-insensitively that the expected text is
											' contained in the reply. A miss is turned into an
											' exception so it goes through the same retry path.
											If responces.IndexOf(action.Response, StringComparison.OrdinalIgnoreCase) < 0 Then
												Throw New ApplicationException("レスポンス内容に期待値に一致する内容が存在しません。" & "："  & action.Response)
											End If
											isComplete = True
										Catch ex As Exception
											' Failures are swallowed while retries remain and
											' rethrown once retry is 1 or less. With Retry = 3,
											' the attempts at 3 and 2 retry silently and the one
											' at 1 rethrows to the Catch below.
											If Not action.IgnoreException AndAlso retry <= 1 Then
												Throw
											End If
										End Try
										
										retry -= 1
									Loop While Not isComplete AndAlso retry >= 0
									OnActionExecution(server, action, Nothing)
									Exit Select
								Else
									' Unknown telnet subcommands leave isComplete False.
									Exit Select
								End If
							ElseIf values(0).ToLower() = "collection" Then

								' Gives the invoker the action, the whole action list and the
								' current index, then the remaining tokens, so it can work on the
								' surrounding script.
								arguments.Add(action)

								arguments.Add(actionCollection)

								arguments.Add(i)

								For j As Integer = 1 To values.Length - 1
									arguments.Add(values(j))
								Next

								isComplete = True
								Exit Select
							End If
							' Any other verb passes the action followed by all tokens, the verb
							' included.
							arguments.Add(action)
							For j As Integer = 0 To values.Length - 1
								arguments.Add(values(j))
							Next
							
							isComplete = True
						Catch ex As Exception
							' Reported even when IgnoreException is set, unlike the other
							' services.
							OnActionExecution(server, action, ex)
						End Try
						
					End Select
					
					' The invoker runs after the service step whether it completed or not. The
					' event uses a copy whose Request is the Identifier.
					If Not String.IsNullOrEmpty(action.Identifier) Then
						Dim act As ActionEntity = action.Clone()
						act.Request = action.Identifier
						Try
							_invoker.Invoke(action.Identifier, arguments.ToArray())
							OnActionExecution(server, act, Nothing)
						Catch ex As Exception
							OnActionExecution(server, act, ex)
							' A failing invoker marks the action incomplete, so it stops the run
							' unless IgnoreException is set.
							isComplete = False
						End Try
					End If
					If Not isComplete AndAlso Not action.IgnoreException Then
						Throw New ScriptException(action)
					End If
					
					' Percentage after the action: with 3 actions, i = 0 gives 1 / 3 * 100 = 33.3,
					' reported as 33.
					OnProgressChange(Convert.ToInt32(CDbl((i+1)) / CDbl(actionCollection.Count)*100))
				Next
				
				' Complete is raised only when a Complete message is configured.
				If _messages.ContainsKey("Complete") Then
					OnProcessStateChange(ProcessState.Complete, _messages("Complete"))
				End If
			Catch ex As Exception
				' Logged without an action, so only the exception details are written.
				TraceWrite(Nothing, ex)
				OnProcessStateChange(ProcessState.Failure, ex)
				Throw
			Finally
				' ========== コントロールの破棄 ==========
				Try
					' When no login ran, ftp is Nothing and this access throws. The empty Catch
					' swallows that, as it does any close error, so one cleanup step cannot skip
					' the next.
					If ftp.Connected Then
						ftp.Close()
					End If
				Catch
				End Try
				Try
					If telnet.Connected Then
						telnet.Close()
					End If
				Catch
				End Try
				Try
					If _process IsNot Nothing Then
						' Disposed at the end of every run, whether it succeeded or not.
						_process.Dispose()
					End If
				Catch
				End Try
			End Try
		End Sub
		
		''' <summary>
		''' Writes the message both to System.Diagnostics.Trace and to the debug LogWriter. The
		''' Service and Request lines are left out when action is Nothing.
		''' </summary>
		Private Sub TraceWrite(ByVal action As ActionEntity, ByVal ex As Exception)
			Dim message As New StringBuilder()
			' VB strings have no escapes, so \n here is a literal two-character marker that the
			' Replace below turns into CRLF.
			message.AppendFormat("[{0}]\n", Now)
			If action IsNot Nothing Then
				message.AppendFormat("(Service)   {0}\n", action.Service)
				message.AppendFormat("(Request)   {0}\n", action.Request)
			End If
			message.AppendFormat("(Source)    {0}\n", ex.Source)
			message.AppendFormat("(Message)   {0}\n", ex.Message)
			message.AppendFormat("(StackTrace)\n{0}\n", ex.StackTrace)
			message = message.Replace("\n", vbCrLf)
			System.Diagnostics.Trace.WriteLine(message.ToString())
			
			_trace.Write(message.ToString())
		End Sub
		
		#Region "ProcessStateChanged event"

		Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState)
			OnProcessStateChange(state, String.Empty)
		End Sub
		
		Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String)
			OnProcessStateChange(New ProcessStateChangedEventArgs(state, message))
		End Sub
		
		Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal ex As Exception)
			OnProcessStateChange(New ProcessStateChangedEventArgs(state, ex))
		End Sub
		
		Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String, ByVal ex As Exception)
			OnProcessStateChange(New ProcessStateChangedEventArgs(state, message, ex))
		End Sub
		
		''' <summary>
		''' The overloads above all end here. With a synchronizing object the handler is queued with
		''' BeginInvoke, and Execute carries on without waiting.
		''' </summary>
		Protected Overridable Sub OnProcessStateChange(ByVal e As ProcessStateChangedEventArgs)
			If _processStateChanged Is Nothing Then
				Exit Sub
			End If
			
			If _synchronizingObject IsNot Nothing Then
				_synchronizingObject.BeginInvoke(_processStateChanged, New Object() {Me, e})
			Else
				_processStateChanged.Invoke(Me, e)
			End If
		End Sub
		
		#End Region
		
		#Region "ProgressChanged event"

		Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
			OnProgressChange(percentage, String.Empty)
		End Sub
		
		Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
			OnProgressChange(New ProgressChangedEventArgs(percentage, message))
		End Sub
		
		''' <summary>
		''' Same delivery rule as state changes: queued when a synchronizing object is set, called
		''' directly otherwise.
		''' </summary>
		Protected Overridable Sub OnProgressChange(ByVal e As ProgressChangedEventArgs)
			If _progressChanged Is Nothing Then
				Exit Sub
			End If
			
			If _synchronizingObject IsNot Nothing Then
				_synchronizingObject.BeginInvoke(_progressChanged, New Object() {Me, e})
			Else
				_progressChanged.Invoke(Me, e)
			End If
		End Sub
		
		#End Region
		
		Private Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice, ByVal exception As Exception)
			If _statusChanged IsNot Nothing Then
				If _synchronizingObject IsNot Nothing Then
					_synchronizingObject.BeginInvoke(_statusChanged, New Object() {Me, New Scripts.StatusChangedEventArgs(eventType, server, exception)})
				Else
					_statusChanged.Invoke(Me, New Scripts.StatusChangedEventArgs(eventType, server, exception))
				End If
			End If
		End Sub
		
		''' <summary>
		''' Unlike the other events, this one uses Invoke, so Execute waits until the handlers have
		''' finished before moving on.
		''' </summary>
		Protected Sub OnActionExecution(ByVal device As INetDevice, ByVal action As ActionEntity, ByVal exception As Exception)
			If _actionExecution IsNot Nothing Then
				If _synchronizingObject IsNot Nothing Then
					_synchronizingObject.Invoke(_actionExecution, New Object() {Me, New Scripts.ActionExecutionEventArgs(device, action, exception)})
				Else
					_actionExecution.Invoke(Me, New Scripts.ActionExecutionEventArgs(device, action, exception))
				End If
			End If
		End Sub
		
		''' <summary>
		''' Looks up the BmsManager settings for the system and server type and returns their
		''' SystemCharset. It throws InvalidOperationException when the settings are missing or the
		''' charset is blank.
		''' </summary>
		Private Shared Function GetFileSystemCharset(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As String
			Dim manager As New BmsManager()
			Dim lcmEntity As BmsEntity = manager.GetBmsEntity(systemType, serverType)
			If lcmEntity Is Nothing Then
				Throw New InvalidOperationException(String.Format("{0} {1} のビルマネジメントシステム設定が見つかりませんでした。", systemType, serverType))
			End If
			If Not StringUtils.HasText(lcmEntity.SystemCharset) Then
				Throw New InvalidOperationException(String.Format("{0} {1} のプログラム動作時のコードページ名が未設定です。", systemType, serverType))
			End If
			
			Return lcmEntity.SystemCharset
		End Function
		
	End Class
	
End Namespace
