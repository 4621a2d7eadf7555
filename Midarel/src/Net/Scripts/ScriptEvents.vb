Imports System.ComponentModel
Imports PSC.Framework.Net.Scripts
Imports Midarel.Entity

Namespace Net.Scripts

    ''' <summary>
    ''' Status codes the invokers raise with StatusChanged (the progress window reads them as
    ''' numbers): a cancelable part starts or ends, the total size or the traffic is updated (the
    ''' server's "size" / "traffic" parameter).
    ''' </summary>
    Public Enum ControlStatus
        cancelable = 18
        uncancelable = 19
        size = 20
        update = 21
    End Enum

    ''' <summary>Asks the listeners whether the step about to run shall be cancelled.</summary>
    Public Class ActionCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal server As ServerEntity, ByVal action As ActionEntity, ByVal cancel As Boolean)
            MyBase.New(cancel)
            Me.Server = server
            Me.Action = action
        End Sub

        Public ReadOnly Property Server As ServerEntity
        ''' <summary>The step, or Nothing when a step checks between its own parts.</summary>
        Public ReadOnly Property Action As ActionEntity

    End Class

    Public Delegate Sub ActionCancelEventHandler(ByVal sender As Object, ByVal e As ActionCancelEventArgs)

    ''' <summary>A step was cancelled by a listener of ActionExecuting.</summary>
    <Serializable()>
    Public Class ActionCancelException
        Inherits ScriptException

        Public Sub New(ByVal action As ActionEntity)
            MyBase.New(action)
        End Sub

    End Class

End Namespace
