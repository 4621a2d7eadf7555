' Loads a Command script document from a file, either plain XML or a Rijndael-encrypted XML file
' chosen by extension, and runs one named script of one device against a server. Execute walks
' that script's actions in order, driving ping, FTP, telnet or handler steps with retries. Each
' action can pass the values it gathered to the AbstractInvoker under its Identifier. Progress,
' per-action results and the final state are reported through custom events, marshalled through
' SynchronizingObject when one is set. Load must run before Execute, because Execute reads the
' document it fills in.
Imports System.Text
Imports System.Threading
Imports PSC.Framework
Imports PSC.Framework.Net.Ftp
Imports PSC.Framework.Net
Imports PSC.Framework.Collections
Imports PSC.Framework.Serialization
Imports PSC.Framework.Net.Sockets
Imports PSC.Framework.Net.Telnet
Imports Midarel.Common.Util
Imports Midarel.Controller
Imports Midarel.Entity
Imports PSC.Framework.Trace
Imports PSC.Framework.Util
Imports PSC.Framework.Security.Cryptography
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Net.Scripts
Imports System.IO
Imports System.ComponentModel


Namespace Manager


Public Class BACnetCommandManager

#Region "Defined Variant"

    ''' <summary>
    ''' When set, every event is raised through this object instead of directly on the calling
    ''' thread.
    ''' </summary>
    Private _synchronizingObject As ISynchronizeInvoke

    ''' <summary>
    ''' Script file location: the application path joined with the "Script" app setting; Load and
    ''' Save both use it, and its extension decides whether the file is encrypted.
    ''' </summary>
    Private _path As String = String.Format("{0}\{1}", AppUtils.GetAppPath, AppUtils.GetAppSetting("Script"))

    ''' <summary>
    ''' Local folder used for FTP get/put file names that are not "?TEMPORARY"; it is only read by
    ''' Execute and set through WorkDirectory.
    ''' </summary>
    Private _workDirectory As String

    ''' <summary>
    ''' Script document filled by Load; Execute looks devices and scripts up in it, and Save writes
    ''' it back.
    ''' </summary>
    Private _command As Command

    ''' <summary>
    ''' Receives the collected arguments of any action that has an Identifier.
    ''' </summary>
    Private _invoker As AbstractInvoker

    ''' <summary>
    ''' Log target for TraceWrite, named "debug" in the constructor.
    ''' </summary>
    Private _trace As LogWriter = New LogWriter

    ''' <summary>
    ''' Delegate fields that back the custom events below, combined and removed by hand so the On*
    ''' methods can choose how to invoke them.
    ''' </summary>
    Private _processStateChanged As ProcessStateChangedEventHandler

    Private _progressChanged As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler

    Private _statusChanged As PSC.Framework.Net.Scripts.StatusChangedEventHandler

    Private _actionExecution As ActionExecutionEventHandler

#End Region

#Region "Constructors and Destructor"

    ''' <summary>
    ''' Takes the invoker and loads it once, here, so it is ready before any Execute call.
    ''' </summary>
    Public Sub New(ByVal invoker As AbstractInvoker)

        _trace.Name = "debug"
        
        _invoker = invoker
        _invoker.Load()
    End Sub

#End Region

#Region "Public Method"

    ''' <summary>
    ''' Loads the object from the file
    ''' </summary>
    Public Sub Load()
        ' A ".xml" path, matched case-insensitively, is plain XML; any other extension is read as
        ' encrypted with the same fixed password Save uses.
        If _path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
            Dim serializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
            _command = serializer.Deserialize(_path)
        Else
            Using stream As New FileStream(_path, FileMode.Open)
                Using ms As New MemoryStream
                    ' Sizes the buffer to the whole file and reads it in one call; a zero-length
                    ' file gives an empty array.
                    Dim buffer(0 To CInt(stream.Length - 1)) As Byte
                    stream.Read(buffer, 0, buffer.Length)

                    Dim rmngr As New RijndaelManager
                    ' Decrypts the buffer into ms, whose bytes are then deserialized through a
                    ' second stream positioned at the start.
                    rmngr.Decrypt(ms, buffer, "<script-file-password>")

                    Using xs As New MemoryStream(ms.ToArray)
                        Dim serializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                        _command = serializer.Deserialize(xs)
                    End Using

                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Creates the target folder if needed, then writes _command in the same format Load expects
    ''' for the path's extension, so a saved file loads back.
    ''' </summary>
    Public Sub Save()
        Dim directoryName As String = Path.GetDirectoryName(_path)
        If Not Directory.Exists(directoryName) Then
            Directory.CreateDirectory(directoryName)
        End If

        If _path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
            Dim serializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
            serializer.Serialize(_path, _command)
        Else
            ' FileMode.Create truncates an existing script file before the encrypted bytes are
            ' written.
            Using sw As New FileStream(_path, FileMode.Create)
                Using ms As New MemoryStream
                    Dim serializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                    serializer.Serialize(ms, _command)

                    Dim rmngr As New RijndaelManager
                    rmngr.Encrypt(sw, ms.ToArray, "<script-file-password>")
                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Runs script number operation of the device matching the server's SystemType and ServerType,
    ''' one action at a time. A failed action throws ScriptException unless it sets IgnoreException;
    ''' any exception stops the run, reports Failed and is rethrown. The FTP and telnet clients are
    ''' shared by all actions of this call, so a login action must come before the steps that use
    ''' that session, and both are closed at the end.
    ''' </summary>
    Public Sub Execute(ByVal operation As Integer, ByVal server As ServerEntity)

        Dim ping As New Ping
        ' Placeholder clients so the Finally block and handler steps always have an object; an FTP
        ' or telnet "login" action replaces them.
        Dim ftp As Connects.IFtpClient = New Connects.FrameworkFtpClient
        Dim telnet As Telnet = New Telnet

        Try
            Dim operationCollection As ActionCollection
            ' Throws if the device lookup fails or the operation index is out of range, which
            ' lands in the outer Catch as Failed.
            Dim device As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
            operationCollection = device.ScriptCollection(operation).ActionCollection
          
            For i As Integer = 0 To operationCollection.Count - 1
                Dim action As ActionEntity = operationCollection(i)

                ' Before the action runs, reports progress for the actions already done plus the
                ' message mapped from action.Progress; e.g. i = 2 of 8 gives 25.
                If Not String.IsNullOrEmpty(action.Progress) AndAlso _Messages.ContainsKey(action.Progress) Then
                    OnProgressChange(Convert.ToInt32((i / operationCollection.Count) * 100), _Messages(action.Progress))
                End If

                ' Retry counts extra attempts: with 2 the loop runs at most three times (2, 1, 0,
                ' then -1 ends it). A negative value becomes 255, so up to 256 attempts.
                Dim retry As Integer = action.Retry
                If retry < 0 Then
                    retry = Byte.MaxValue
                End If

                Dim passed As Boolean = False

                ' Created once per action with the server first; values added by an attempt that
                ' later fails stay in the list for the invoker.
                Dim arguments As List(Of Object) = New List(Of Object)
                arguments.Add(server)

                Select Case action.Service

                    Case Scripts.Service.Ping

                        ' An empty Response defaults to "true"; this is written back into the
                        ' action inside _command, so a later Save would store it.
                        If String.IsNullOrEmpty(action.Response) Then
                            action.Response = "true"
                        End If

                        ' "true" passes when Send returns without throwing, "false" passes when
                        ' Send throws; any other Response never passes and uses up all retries.
                        Do
                            Try
                                ping.Send(server.Address)
                                If action.Response.ToLowerInvariant = "true" Then
                                    passed = True
                                End If
                            Catch ex As Exception
                                If Not action.IgnoreException Then
                                    OnActionExecution(server, action, ex)
                                End If
                                If action.Response.ToLowerInvariant = "false" Then
                                    passed = True
                                End If
                            End Try
                            retry -= 1
                        Loop While Not passed AndAlso retry >= 0

                        ' Reported once after the retry loop with no exception, whether or not the
                        ' ping passed.
                        OnActionExecution(server, action, Nothing)
                    Case Scripts.Service.Ftp
                        ' The request is split into a verb in datas(0) followed by its arguments;
                        ' a verb not handled below still counts as passed.
                        Dim datas() As String = StringUtils.SplitData(action.Request)

                        Do
                            Try
                                If datas(0).ToLowerInvariant = "login" Then
                                    ftp = Connects.FtpClientFactory.Create(server)
                                    ' Default timeout of 60000, replaced by datas(3) when that
                                    ' fourth field is present.
                                    ftp.Timeout = 60000
                                    ftp.Server = server.Address
                                    ftp.Username = datas(1)
                                    ftp.Password = datas(2)
                                    ftp.FileType = FileType.Binary
                                    ftp.Charset = "euc-jp"

                                    If datas.Length > 3 Then
                                        ftp.Timeout = Convert.ToInt32(datas(3))
                                    End If

                                ElseIf datas(0).ToLowerInvariant = "logoff" Then
                                    If ftp.Connected Then
                                        ftp.Close()
                                    End If
                                ElseIf datas(0).ToLowerInvariant = "cd" Then
                                    ftp.SetDirectory(datas(1))
                                ElseIf datas(0).ToLowerInvariant = "get" Then

                                    ' A name with "*" downloads every match into the work
                                    ' directory; a bare "*" is sent as an empty pattern.
                                    If datas(2).IndexOf("*") > -1 Then
                                        Dim filePattern As String = String.Empty
                                        If datas(2) <> "*" Then
                                            filePattern = datas(2)
                                        End If

                                        Dim fileCollection() As FtpFile = ftp.Get(datas(1), filePattern, _workDirectory, True, False)

                                        arguments.Add(fileCollection)
                                    ElseIf String.Equals(datas(2), "?MEMORY", StringComparison.InvariantCultureIgnoreCase) Then
                                        For index As Integer = 3 To datas.Length - 1
                                            arguments.Add(datas(index))
                                        Next

                                        ' Split pattern 
                                        Dim patterns() As String = datas(1).Split(CChar(";"))
                                        Dim pathCollection As List(Of String) = New List(Of String)
                                        Dim filenameCollection As List(Of String) = New List(Of String) 
                                        For Each pattern As String In patterns
                                            Dim fullPath As String = pattern.Substring(pattern.IndexOf("/"), pattern.LastIndexOf("/") - pattern.IndexOf("/") + 1)
                                            pathCollection.Add(fullPath)

                                            If pattern.IndexOf("*") > -1 AndAlso pattern.IndexOf("*") <> pattern.Length - 1 Then
                                                filenameCollection.Add(pattern.Substring(pattern.IndexOf("*")))
                                            Else
                                                filenameCollection.Add(String.Empty)
                                            End If
                                        Next

                                        ' Download file and add into argument
                                        For j As Integer = 0 To pathCollection.Count - 1
                                            Dim fileCollection() As FtpFile = ftp.Get(pathCollection(j), filenameCollection(j), False)
                                            arguments.Add(fileCollection)

                                            ' Each folder downloaded gets its own ActionExecution
                                            ' event, on a clone whose Request is the folder plus
                                            ' its pattern, so the stored action is left unchanged.
                                            Dim tmpScript As ActionEntity = action.Clone
                                            tmpScript.Request = String.Concat(pathCollection(j), " ", filenameCollection(j))
                                            OnActionExecution(server, tmpScript, Nothing)
                                        Next
                                    Else

                                        Dim localFile As String = String.Empty
                                        ' "?TEMPORARY" downloads to a new temp file; any other
                                        ' name is taken relative to the work directory.
                                        If String.Equals(datas(2), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                                            localFile = Path.GetTempFileName
                                        Else
                                            localFile = String.Concat(_workDirectory, "\", datas(2))
                                        End If

                                        Dim file As FtpFile = ftp.Get(datas(1), localFile)

                                        arguments.Add(file)
                                    End If
                                ElseIf datas(0).ToLowerInvariant = "put" Then
                                    Dim localFile As String = String.Empty
                                    ' Same rule for the local source of an upload; the remote
                                    ' target is datas(2).
                                    If String.Equals(datas(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                                        localFile = Path.GetTempFileName
                                    Else
                                        localFile = String.Concat(_workDirectory, "\", datas(1))
                                    End If

                                    Dim files As FtpFile = ftp.Put(localFile, datas(2))
                                    arguments.Add(files)
                                ElseIf datas(0).ToLowerInvariant = "mkdir" Then
                                    ' Each ";"-separated folder is created with its own
                                    ' MakeDirectory command.
                                    Dim directories() As String = datas(1).Split(CChar(";"))

                                    For Each directory As String In directories
                                        Dim response As Invoke = ftp.Invoke(FtpCommand.MakeDirectory, directory, False)
                                    Next

                                ElseIf datas(0).ToLowerInvariant = "delete" Then
                                    Dim fileCollection As New List(Of FtpFile)
                                    Dim paths() As String = datas(1).Split(CChar(";")) '长的存在于前边
                                    ' Sorting and then reversing puts a path before its own
                                    ' prefixes, e.g. "/a/b" before "/a", so nested entries are
                                    ' removed before their parent.
                                    Array.Sort(paths)
                                    Array.Reverse(paths)

                                    For Each path As String In paths
                                        ' Deleted entries are gathered here, and each path raises
                                        ' its own event on a clone whose Request is that path.
                                        fileCollection.AddRange(ftp.Delete(path, String.Empty, True, True))

                                        Dim copy As ActionEntity = action.Clone
                                        copy.Request = path
                                        OnActionExecution(server, copy, Nothing)
                                    Next

                                ElseIf datas(0).ToLowerInvariant = "list" Then
                                    Dim files As Listing = ftp.List(datas(1), True)

                                    arguments.Add(files)

                                    ' Fields after the remote path are passed on to the invoker
                                    ' after the listing.
                                    For index As Integer = 2 To datas.Length - 1
                                        arguments.Add(datas(index))
                                    Next
                                End If

                                ' Reached only when the verb finished without throwing; a thrown
                                ' error is reported unless IgnoreException and the next attempt
                                ' starts.
                                passed = True

                            Catch ex As Exception
                                If Not action.IgnoreException Then
                                    OnActionExecution(server, action, ex)
                                End If
                            End Try

                            retry = retry - 1
                        Loop While Not passed AndAlso retry >= 0

                        OnActionExecution(server, action, Nothing)
                    Case Scripts.Service.Telnet
                        Dim datas() As String = StringUtils.SplitData(action.Request)
                        Dim response As String = String.Empty

                        ' Loop condition for the telnet retries; it also waits one second before
                        ' each further attempt, so no delay follows the last one. Its argument is
                        ' not used.
                        Dim compare As Predicate(Of Boolean) = Function()
                                                                   Dim result As Boolean = (Not passed AndAlso retry >= 0)
                                                                   If result Then
                                                                       Thread.Sleep(1000)
                                                                   End If
                                                                   Return result
                                                               End Function
                        Do
                            ' Cleared per attempt so a retry does not judge or pass on text from
                            ' an earlier try.
                            response = String.Empty
                            Try
                                If datas(0).ToLowerInvariant = "login" Then
                                    telnet = New Telnet
                                    telnet.ConnectTimeout = 30000
                                    telnet.ReceiveTimeout = 180000
                                    telnet.Charset = "euc-jp"

                                    ' With four or more fields the three arguments go to Login
                                    ' directly; with fewer, datas(1) and datas(2) are used with
                                    ' the prompt "word :" and empty values for the first two
                                    ' strings.
                                    If datas.Length >= 4 Then
                                        telnet.Login(server.Address, datas(1), datas(2), datas(3))
                                    Else
                                        telnet.Login(server.Address, String.Empty, String.Empty, datas(1), "word :", datas(2))
                                    End If
                                ElseIf datas(0).ToLowerInvariant = "logoff" Then
                                    If telnet.Connected Then
                                        telnet.Close()
                                    End If
                                Else
                                    ' Any other verb sends the whole Request line, not only
                                    ' datas(0), followed by CRLF.
                                    telnet.Send(String.Concat(action.Request, vbCrLf))

                                    ' No expected text, or text beginning with "-", reads the
                                    ' stream until something arrives; otherwise it waits for the
                                    ' expected text.
                                    If String.IsNullOrEmpty(action.Response) OrElse action.Response.StartsWith("-") Then

                                        Do While String.IsNullOrEmpty(response)
                                            response &= telnet.Stream.Read

                                        Loop
                                    Else
                                        response &= telnet.WaitFor(action.Response)
                                    End If

                                End If

                                ' A leading "-" inverts the check: with "-ERROR", a reply of "OK"
                                ' passes and "ERROR 5" fails and retries. All other cases pass
                                ' once no exception occurred.
                                If Not String.IsNullOrEmpty(action.Response) AndAlso action.Response.StartsWith("-") Then
                                    passed = response.IndexOf(action.Response.Substring(1)) < 0
                                Else
                                    passed = True
                                End If

                                ' Login and logoff steps also add their empty response, so each
                                ' successful attempt adds one string.
                                arguments.Add(response)
                            Catch ex As Exception
                                If Not action.IgnoreException Then
                                    OnActionExecution(server, action, ex)
                                End If
                            End Try

                            retry -= 1
                        Loop While compare(True)

                        OnActionExecution(server, action, Nothing)
                    Case Scripts.Service.Handler
                        ' Handler steps run once with no retry loop; unlike the other services,
                        ' their exceptions are always reported, even with IgnoreException set.
                        Dim datas() As String = StringUtils.SplitData(action.Request)

                        Try
                            If datas(0).ToLowerInvariant = "ftp" Then
                                passed = True

                                ' Hands the shared FTP client and the action to the invoker;
                                ' "truncate" as the first field also adds the whole script
                                ' document.
                                arguments.Add(ftp)
                                arguments.Add(action)

                                If datas.Length > 1 AndAlso datas(1).ToLowerInvariant = "truncate" Then
                                    arguments.Add(_command)
                                End If

                                ' All fields after "ftp" follow, so "truncate" itself is passed as
                                ' well.
                                For index As Integer = 1 To datas.Length - 1
                                    arguments.Add(datas(index))
                                Next

                                OnActionExecution(server, action, Nothing)

                            ElseIf datas(0).ToLowerInvariant = "telnet" Then

                                If datas(1).ToLowerInvariant = "timeout" Then
                                    Dim timeount As Integer = 0
                                    ' A value that does not parse leaves passed False, so the
                                    ' action fails unless IgnoreException is set.
                                    If Integer.TryParse(datas(2), timeount) Then
                                        telnet.ReceiveTimeout = timeount
                                        passed = True

                                        OnActionExecution(server, action, Nothing)
                                    End If
                                End If

                            ElseIf datas(0).ToLowerInvariant = "sleep" Then
                                ' The value is in seconds and blocks this thread for the whole
                                ' wait.
                                Thread.Sleep(Integer.Parse(datas(1)) * 1000)
                                passed = True

                            ElseIf datas(0).ToLowerInvariant = "collection" Then
                                ' Gives the invoker the action, the whole action collection and
                                ' the current index, so it can look at the neighbouring actions.
                                arguments.Add(action)
                                arguments.Add(operationCollection)
                                arguments.Add(i)

                                For index As Integer = 1 To datas.Length - 1
                                    arguments.Add(datas(index))
                                Next
                                
                                passed = True
                            ElseIf datas(0).ToLowerInvariant = "none" Then

                                arguments.Add(action)

                                For index As Integer = 1 To datas.Length - 1
                                    arguments.Add(datas(index))
                                Next

                                passed = True
                            Else

                                ' An unknown handler keyword passes the raw Request string to the
                                ' invoker.
                                arguments.Add(action.Request)
                                passed = True

                            End If

                        Catch ex As Exception
                            OnActionExecution(server, action, ex)
                        End Try
                End Select

                ' An action with an Identifier sends the collected arguments to the invoker;
                ' events for it use a clone whose Request is the identifier.
                If Not String.IsNullOrEmpty(action.Identifier) Then
                    Dim copy As ActionEntity = action.Clone
                    copy.Request = action.Identifier

                    Try
                        _invoker.Invoke(action.Identifier, arguments.ToArray)
                        OnActionExecution(server, copy, Nothing)
                    Catch ex As Exception
                        OnActionExecution(server, copy, ex)
                        ' An invoker failure marks the action failed even if its service step
                        ' passed, so the check below throws unless IgnoreException.
                        passed = False ' Stop executing
                    End Try

                End If

                ' After the action, progress is (i + 1) / count * 100 passed through RoundDown
                ' with zero digits; e.g. 1 of 3 done gives 33.33 before rounding.
                Dim percentage As Double = NumberUtils.RoundDown(CDbl((i + 1) / operationCollection.Count * 100), 0)
                OnProgressChange(Convert.ToInt32(percentage))

                If Not passed AndAlso Not action.IgnoreException Then
                    Throw New ScriptException(action)
                End If

            Next

            ' Complete is raised only when a "Complete" message is defined; otherwise a successful
            ' run raises no state change.
            If _Messages.ContainsKey("Complete") Then
                OnProcessStateChange(PSC.Framework.UI.Forms.Control.ProcessState.Complete, _Messages("Complete"))
            End If

        Catch ex As Exception
            ' The trace entry has no action details, only the exception; the exception is then
            ' rethrown to the caller.
            TraceWrite(Nothing, ex)
            OnProcessStateChange(ProcessState.Failed, ex)
            Throw
        Finally
            ' Each close is wrapped separately so a failing FTP close does not prevent the telnet
            ' close or hide the original exception.
            Try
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
        End Try
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' When set, events are marshalled through this object; progress and state events are posted
    ''' without waiting, while ActionExecution waits for its handlers.
    ''' </summary>
    Public Property SynchronizingObject() As ISynchronizeInvoke
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal value As ISynchronizeInvoke)
            _synchronizingObject = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before running a script that gets or puts files by name outside "?TEMPORARY".
    ''' </summary>
    Public Property WorkDirectory() As String
        Get
            Return _workDirectory
        End Get
        Set(ByVal value As String)
            _workDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Maps keys to display text; Execute looks up each action's Progress value and the "Complete"
    ''' key here, and it must be set before Execute runs.
    ''' </summary>
    Public Property Messages() As Dictionary(Of String, String)
#End Region

    ''' <summary>
    ''' Builds a multi-line report with "\n" markers, which VB strings do not treat as escapes, then
    ''' turns them into CRLF before writing it to System.Diagnostics.Trace and to the debug log.
    ''' </summary>
    Private Sub TraceWrite(ByVal action As PSC.Framework.Net.Scripts.ActionEntity, ByVal ex As System.Exception)
        Dim msg As New StringBuilder

        ' Timestamp from Now, in the current culture's default format.
        msg.AppendFormat("[{0}]\n", Now)
        If action IsNot Nothing Then
            msg.AppendFormat("(Service)   {0}\n", action.Service)
            msg.AppendFormat("(Request)   {0}\n", action.Request)
        End If
        msg.AppendFormat("(Source)    {0}\n", ex.Source)
        msg.AppendFormat("(Message)   {0}\n", ex.Message)
        msg.AppendFormat("(StackTrace)\n{0}\n", ex.StackTrace)
        msg = msg.Replace("\n", vbCrLf)
        System.Diagnostics.Trace.WriteLine(msg.ToString)

        _trace.Write(msg.ToString)
    End Sub

#Region "Event Define"

    ''' <summary>
    ''' Handlers are kept in _processStateChanged, which the On methods invoke themselves.
    ''' </summary>
    Public Custom Event ProcessStateChanged As ProcessStateChangedEventHandler
        AddHandler(ByVal value As ProcessStateChangedEventHandler)
            _processStateChanged = CType([Delegate].Combine(_processStateChanged, value), ProcessStateChangedEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As ProcessStateChangedEventHandler)
            _processStateChanged = CType([Delegate].Remove(_processStateChanged, value), ProcessStateChangedEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
            If _processStateChanged IsNot Nothing Then
                _processStateChanged.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The overloads below build ProcessStateChangedEventArgs and all end in the args overload,
    ''' which chooses how to raise the event.
    ''' </summary>
    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState)
        OnProcessStateChange(state, String.Empty)
    End Sub

    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal message As String)
        OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message))
    End Sub

    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal ex As System.Exception)
        OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, ex))
    End Sub

    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal message As String, ByVal ex As System.Exception)
        OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message, ex))
    End Sub

    ''' <summary>
    ''' Returns at once with no handlers; with a synchronizing object the event is posted by
    ''' BeginInvoke and this call does not wait for it.
    ''' </summary>
    Protected Overridable Sub OnProcessStateChange(ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
        If _processStateChanged Is Nothing Then Exit Sub
        If _synchronizingObject IsNot Nothing Then
            _synchronizingObject.BeginInvoke(_processStateChanged, New Object() {Me, e})
        Else
            _processStateChanged.Invoke(Me, e)
        End If
    End Sub

    Public Custom Event StatusChanged As PSC.Framework.Net.Scripts.StatusChangedEventHandler
        AddHandler(ByVal value As PSC.Framework.Net.Scripts.StatusChangedEventHandler)
            _statusChanged = CType([Delegate].Combine(_statusChanged, value), PSC.Framework.Net.Scripts.StatusChangedEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As PSC.Framework.Net.Scripts.StatusChangedEventHandler)
            _statusChanged = CType([Delegate].Remove(_statusChanged, value), PSC.Framework.Net.Scripts.StatusChangedEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.Net.Scripts.StatusChangedEventArgs)
            If _statusChanged IsNot Nothing Then
                _statusChanged.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raises StatusChanged with a new args object, posted asynchronously when a synchronizing
    ''' object is set.
    ''' </summary>
    Private Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As PSC.Framework.Net.INetDevice, ByVal exception As System.Exception)
        If Not _statusChanged Is Nothing Then
            If _synchronizingObject IsNot Nothing Then
                _synchronizingObject.BeginInvoke(_statusChanged, New Object() {Me, New PSC.Framework.Net.Scripts.StatusChangedEventArgs(eventType, server, exception)})
            Else
                _statusChanged.Invoke(Me, New PSC.Framework.Net.Scripts.StatusChangedEventArgs(eventType, server, exception))
            End If
        End If
    End Sub

    Public Custom Event ProgressChanged As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler
        AddHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
            _progressChanged = CType([Delegate].Combine(_progressChanged, value), PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
            _progressChanged = CType([Delegate].Remove(_progressChanged, value), PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs)
            If _progressChanged IsNot Nothing Then
                _progressChanged.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The overloads build ProgressChangedEventArgs and end in the args overload; an empty message
    ''' means percentage only.
    ''' </summary>
    Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
        OnProgressChange(percentage, String.Empty)
    End Sub

    Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
        OnProgressChange(New PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs(percentage, message))
    End Sub

    ''' <summary>
    ''' Progress is posted by BeginInvoke when marshalled, so handlers may run after Execute has
    ''' moved on.
    ''' </summary>
    Protected Overridable Sub OnProgressChange(ByVal e As PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs)
        If _progressChanged Is Nothing Then Exit Sub
        If _synchronizingObject IsNot Nothing Then
            _synchronizingObject.BeginInvoke(_progressChanged, New Object() {Me, e})
        Else
            _progressChanged.Invoke(Me, e)
        End If
    End Sub

    Public Custom Event ActionExecution As ActionExecutionEventHandler
        AddHandler(ByVal value As ActionExecutionEventHandler)
            _actionExecution = CType([Delegate].Combine(_actionExecution, value), ActionExecutionEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As ActionExecutionEventHandler)
            _actionExecution = CType([Delegate].Remove(_actionExecution, value), ActionExecutionEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.Net.Scripts.ActionExecutionEventArgs)
            If _actionExecution IsNot Nothing Then
                _actionExecution.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Unlike the other events, this one uses synchronous Invoke, so the script waits until each
    ''' handler returns; the exception argument is Nothing for success reports.
    ''' </summary>
    Protected Sub OnActionExecution(ByVal device As PSC.Framework.Net.INetDevice, ByVal action As PSC.Framework.Net.Scripts.ActionEntity, ByVal exception As System.Exception)
        If _actionExecution IsNot Nothing Then
            If _synchronizingObject IsNot Nothing Then
                _synchronizingObject.Invoke(_actionExecution, New Object() {Me, New PSC.Framework.Net.Scripts.ActionExecutionEventArgs(device, action, exception)})
            Else
                _actionExecution.Invoke(Me, New PSC.Framework.Net.Scripts.ActionExecutionEventArgs(device, action, exception))
            End If
        End If
    End Sub

#End Region




End Class
End Namespace
