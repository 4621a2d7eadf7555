' Starts device operations on background threads: each Begin method fires its worker through a
' delegate's BeginInvoke and returns at once. Each worker reports a start status, wires a
' ProxyInvoker and a command manager to this controller's event handlers, loads the manager and
' calls Execute with a fixed first argument against the server. It then reports success or, with
' the exception, failure. Nothing is returned to the caller; results arrive only through those
' events.
Imports System.Net.Sockets
Imports System.Threading.Thread
Imports Midarel.Controller
Imports Midarel.Entity

Namespace Controller
  Public Class OperationController
    Inherits AbstractCommandController

    Public Sub BeginUpload(ByVal workDirectory As String, ByVal server As ServerEntity)
      Dim handle As New UploadCompliantDelegate(AddressOf Upload)
      ' No callback or EndInvoke is used, so Upload has to catch its own exceptions; it does,
      ' reporting them as status 20.
      handle.BeginInvoke(workDirectory, server, Nothing, Nothing)
    End Sub

    Private Sub Upload(ByVal workDirectory As String, ByVal server As ServerEntity)
      Try
        OnStatusChanged(18, server)

        ' The invoker and the manager both get the same handlers, SynchronizingObject and work
        ' directory, so events from either reach the controller's listeners the same way.
        Dim invoker As New ProxyInvoker()
        AddHandler invoker.StatusChanged, _statusChanged
        AddHandler invoker.ActionExecution, _actionExecution
        AddHandler invoker.ProcessStateChanged, _processStateChanged
        invoker.SynchronizingObject = SynchronizingObject
        invoker.WorkDirectory = workDirectory

        Dim commandManager As New Midarel.IT.Manager.CommandManager(invoker)
        AddHandler commandManager.StatusChanged, _statusChanged
        AddHandler commandManager.ActionExecution, _actionExecution
        AddHandler commandManager.ProcessStateChanged, _processStateChanged
        AddHandler commandManager.ProgressChanged, _progressChanged
        commandManager.SynchronizingObject = SynchronizingObject
        commandManager.WorkDirectory = workDirectory
        commandManager.Messages = Messages
        ' Load is called before Execute on a manager built fresh for this call.
        commandManager.Load()
        ' Argument 0 here; the pulse and setting downloads pass 1 and 2, and the BACnet path may
        ' pass 3.
        commandManager.Execute(0, server)

        ' Reached only if Execute returned without throwing.
        OnStatusChanged(19, server)
      Catch ex As Exception
        ' Any exception, including one from Load or Execute, ends the worker here with status 20
        ' and the exception.
        OnStatusChanged(20, server, ex)
      End Try

    End Sub

    Public Sub BeginUploadBACnet(ByVal workDirectory As String, ByVal server As ServerEntity)
      Dim handle As New UploadBACnetDelegate(AddressOf UploadBACnet)
      handle.BeginInvoke(workDirectory, server, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same sequence as Upload, but with BACnetCommandManager and an Execute argument that depends
    ''' on the server.
    ''' </summary>
    Private Sub UploadBACnet(ByVal workDirectory As String, ByVal server As ServerEntity)
      Try
        OnStatusChanged(18, server)

        Dim invoker As New ProxyInvoker()
        AddHandler invoker.StatusChanged, _statusChanged
        AddHandler invoker.ActionExecution, _actionExecution
        AddHandler invoker.ProcessStateChanged, _processStateChanged
        invoker.SynchronizingObject = SynchronizingObject
        invoker.WorkDirectory = workDirectory

        Dim commandManager As New Midarel.IT.Manager.BACnetCommandManager(invoker)
        AddHandler commandManager.StatusChanged, _statusChanged
        AddHandler commandManager.ActionExecution, _actionExecution
        AddHandler commandManager.ProcessStateChanged, _processStateChanged
        AddHandler commandManager.ProgressChanged, _progressChanged
        commandManager.SynchronizingObject = SynchronizingObject
        commandManager.WorkDirectory = workDirectory
        commandManager.Messages = Messages
        commandManager.Load()
        If server.ServerType = ServerTypes.BACnet Then
          ' True when either parameter converts to True; a parameter that is Nothing converts to
          ' False, and one CBool cannot convert throws into the Catch below. Example: IsSecretMode
          ' True and IsDetailSettingMode False gives argument 3.
          Dim isSecretAndDetail As Boolean = CBool(If(CBool(server.GetParameter("IsSecretMode")) OrElse CBool(server.GetParameter("IsDetailSettingMode")), 1, 0))
          commandManager.Execute(If(isSecretAndDetail, 3, 0), server)
        Else
          ' Servers of any other type always get argument 0.
          commandManager.Execute(0, server)
        End If

        OnStatusChanged(19, server)
      Catch ex As Exception
        OnStatusChanged(20, server, ex)
      End Try
    End Sub

    Public Sub BeginPulseDownload(ByVal workDirectory As String, ByVal server As ServerEntity)
      Dim handle As New PulseDownloadDelegate(AddressOf PulseDownload)
      handle.BeginInvoke(workDirectory, server, Nothing, Nothing)
    End Sub

    Private Sub PulseDownload(ByVal workDirectory As String, ByVal server As ServerEntity)
      Try
        ' Download workers use their own status triples: 21, 22 and 23 here, and 24, 25 and 26 for
        ' settings.
        OnStatusChanged(21, server)

        Dim invoker As New ProxyInvoker()
        AddHandler invoker.StatusChanged, _statusChanged
        AddHandler invoker.ActionExecution, _actionExecution
        AddHandler invoker.ProcessStateChanged, _processStateChanged
        invoker.SynchronizingObject = SynchronizingObject
        invoker.WorkDirectory = workDirectory

        Dim commandManager As New Midarel.IT.Manager.CommandManager(invoker)
        AddHandler commandManager.StatusChanged, _statusChanged
        AddHandler commandManager.ActionExecution, _actionExecution
        AddHandler commandManager.ProcessStateChanged, _processStateChanged
        AddHandler commandManager.ProgressChanged, _progressChanged
        commandManager.SynchronizingObject = SynchronizingObject
        commandManager.WorkDirectory = workDirectory
        commandManager.Messages = Messages
        commandManager.Load()
        ' Argument 1; otherwise the same as Upload.
        commandManager.Execute(1, server)

        OnStatusChanged(22, server)

      Catch ex As Exception
        OnStatusChanged(23, server, ex)
      End Try
    End Sub

    Public Sub BeginSettingDownload(ByVal downloadDirectory As String, ByVal server As ServerEntity)
      ' Reuses PulseDownloadDelegate, whose signature matches SettingDownload.
      Dim handle As New PulseDownloadDelegate(AddressOf SettingDownload)
      handle.BeginInvoke(downloadDirectory, server, Nothing, Nothing)
    End Sub

    Private Sub SettingDownload(ByVal downloadDirectory As String, ByVal server As ServerEntity)
      Try
        OnStatusChanged(24, server)

        Dim invoker As New ProxyInvoker()
        AddHandler invoker.StatusChanged, _statusChanged
        AddHandler invoker.ActionExecution, _actionExecution
        AddHandler invoker.ProcessStateChanged, _processStateChanged
        invoker.SynchronizingObject = SynchronizingObject
        ' The download directory serves as the work directory for both the invoker and the
        ' manager.
        invoker.WorkDirectory = downloadDirectory

        Dim commandManager As New Midarel.IT.Manager.CommandManager(invoker)
        AddHandler commandManager.StatusChanged, _statusChanged
        AddHandler commandManager.ActionExecution, _actionExecution
        AddHandler commandManager.ProcessStateChanged, _processStateChanged
        AddHandler commandManager.ProgressChanged, _progressChanged
        commandManager.SynchronizingObject = SynchronizingObject
        commandManager.WorkDirectory = downloadDirectory
        commandManager.Messages = Messages
        commandManager.Load()
        commandManager.Execute(2, server)

        OnStatusChanged(25, server)
      Catch ex As Exception
        OnStatusChanged(26, server, ex)
      End Try
    End Sub

#Region "Delegate"

    ''' <summary>
    ''' These delegates exist only to give the workers a BeginInvoke; all three share one signature.
    ''' </summary>
    Private Delegate Sub UploadCompliantDelegate(ByVal workDirectory As String, ByVal server As ServerEntity)

    Private Delegate Sub UploadBACnetDelegate(ByVal workDirectory As String, ByVal server As ServerEntity)

  Private Delegate Sub PulseDownloadDelegate(ByVal workDirectory As String, ByVal server As ServerEntity)

#End Region

  End Class
End Namespace
