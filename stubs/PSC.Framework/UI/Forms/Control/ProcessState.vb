' Stand-in for PSC.Framework.UI.Forms.Control.ProcessState and the ProcessStateChanged / ProgressChanged
' event args and handlers (outside framework): how a long-running manager reports to its progress dialog.

Namespace UI.Forms.Control

    ''' <summary>
    ''' State of a running process. Four states; the parts spell them in several ways, and every
    ''' spelling is a second name of the same value, so a dialog that handles one spelling also
    ''' handles what a manager raises under another.
    ''' </summary>
    Public Enum ProcessState
        ''' <summary>Working; the message names the current item (file, step).</summary>
        Running = 1
        Wait = Running
        Ready = Running
        Downloading = Running
        Maximum = Running
        valid = Running

        ''' <summary>Finished successfully.</summary>
        Complete = 2
        Completed = Complete
        Success = Complete
        Sucessed = Complete
        ReadingComplete = Complete
        [Stop] = Complete

        ''' <summary>Ended by an error; the exception (if any) is in the event args.</summary>
        [Error] = 3
        Failure = [Error]
        Failed = [Error]
        Failured = [Error]
        ExceptionError = [Error]

        ''' <summary>Cancelled by the operator.</summary>
        Cancel = 4
        Cancelled = Cancel
        change = Cancel
    End Enum

    Public Class ProcessStateChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _state As ProcessState
        Private ReadOnly _message As String
        Private ReadOnly _exception As Exception

        Public Sub New(state As ProcessState, message As String)
            Me.New(state, message, Nothing)
        End Sub

        ''' <summary>The message is the exception's message.</summary>
        Public Sub New(state As ProcessState, exception As Exception)
            Me.New(state, If(exception Is Nothing, String.Empty, exception.Message), exception)
        End Sub

        Public Sub New(state As ProcessState, message As String, exception As Exception)
            _state = state
            _message = If(message, String.Empty)
            _exception = exception
        End Sub

        Public ReadOnly Property State As ProcessState
            Get
                Return _state
            End Get
        End Property

        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

        Public ReadOnly Property Exception As Exception
            Get
                Return _exception
            End Get
        End Property

    End Class

    Public Delegate Sub ProcessStateChangedEventHandler(sender As Object, e As ProcessStateChangedEventArgs)

    Public Class ProgressChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _percentage As Integer
        Private ReadOnly _message As String

        Public Sub New(percentage As Integer, message As String)
            _percentage = percentage
            _message = message
        End Sub

        ''' <summary>0 to 100.</summary>
        Public ReadOnly Property Percentage As Integer
            Get
                Return _percentage
            End Get
        End Property

        Public ReadOnly Property Message As String
            Get
                Return _message
            End Get
        End Property

    End Class

    Public Delegate Sub ProgressChangedEventHandler(sender As Object, e As ProgressChangedEventArgs)

End Namespace
