Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity

Namespace Controller

    ''' <summary>
    ''' Base of the controllers that run a job (upload, download, ...) on an invoker and a command
    ''' manager. The controller's events carry the job's own status codes and everything the
    ''' invoker and the command manager report; the derived controller hands the _xxx handlers
    ''' to them. With a SynchronizingObject the status is raised on its thread.
    ''' </summary>
    Public MustInherit Class AbstractCommandController

        Public Event StatusChanged As StatusChangedEventHandler
        Public Event ActionExecution As ActionExecutionEventHandler
        Public Event ProcessStateChanged As ProcessStateChangedEventHandler
        Public Event ProgressChanged As ProgressChangedEventHandler

        ''' <summary>Forward the invoker's and command manager's events to this controller's.</summary>
        Protected ReadOnly _statusChanged As StatusChangedEventHandler
        Protected ReadOnly _actionExecution As ActionExecutionEventHandler
        Protected ReadOnly _processStateChanged As ProcessStateChangedEventHandler
        Protected ReadOnly _progressChanged As ProgressChangedEventHandler

        Public Property SynchronizingObject As System.ComponentModel.ISynchronizeInvoke

        ''' <summary>Message texts the command manager shows, by key.</summary>
        Public Property Messages As New Dictionary(Of String, String)

        Protected Sub New()
            _statusChanged = Sub(sender, e) RaiseEvent StatusChanged(sender, e)
            _actionExecution = Sub(sender, e) RaiseEvent ActionExecution(sender, e)
            _processStateChanged = Sub(sender, e) RaiseEvent ProcessStateChanged(sender, e)
            _progressChanged = Sub(sender, e) RaiseEvent ProgressChanged(sender, e)
        End Sub

        ''' <summary>Raises StatusChanged with a status code of the job.</summary>
        Protected Sub OnStatusChanged(ByVal status As Integer, ByVal server As ServerEntity, Optional ByVal ex As Exception = Nothing)
            Dim e As New StatusChangedEventArgs(status, server, ex)
            Dim target As System.ComponentModel.ISynchronizeInvoke = Me.SynchronizingObject
            If target IsNot Nothing AndAlso target.InvokeRequired Then
                target.Invoke(New Action(Sub() RaiseEvent StatusChanged(Me, e)), Nothing)
            Else
                RaiseEvent StatusChanged(Me, e)
            End If
        End Sub

    End Class

End Namespace
