''' <summary>
''' The debug window both programs show in secret mode: it lists what the programs write to
''' System.Diagnostics.Trace (and so the framework's LogWriter) while it is open.
''' </summary>
Public Class DebugWindow
    Inherits Form

    Private ReadOnly _log As New TextBox()
    Private ReadOnly _listener As TraceListener

    Public Sub New()
        Me.Text = "Debug"
        Me.ClientSize = New Size(600, 300)
        _log.Multiline = True
        _log.ReadOnly = True
        _log.ScrollBars = ScrollBars.Both
        _log.WordWrap = False
        _log.Dock = DockStyle.Fill
        Me.Controls.Add(_log)
        _listener = New WindowListener(Me)
        Trace.Listeners.Add(_listener)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Trace.Listeners.Remove(_listener)
        MyBase.Dispose(disposing)
    End Sub

    Private Sub Append(text As String)
        If Me.IsDisposed Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf Append), text)
            Return
        End If
        _log.AppendText(text)
    End Sub

    ''' <summary>Hands every trace line on to the window, from whatever thread writes it.</summary>
    Private Class WindowListener
        Inherits TraceListener

        Private ReadOnly _window As DebugWindow

        Public Sub New(window As DebugWindow)
            _window = window
        End Sub

        Public Overrides Sub Write(message As String)
            If _window.IsHandleCreated Then _window.Append(message)
        End Sub

        Public Overrides Sub WriteLine(message As String)
            Write(message & Environment.NewLine)
        End Sub
    End Class

End Class
