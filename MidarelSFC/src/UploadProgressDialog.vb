' Shows upload progress driven by handlers that a caller attaches: ProgressChanged moves the bar
' and shows a centred message, and ProcessStateChanged updates the transfer line or, on failure or
' stop, shows a result message and closes. A timer animates zero to three trailing dots on the
' message. Each tick stops the timer and restarts it only while _restartable is set; Initialize
' sets it, and the terminal states clear it so the animation ends before the dialog closes.
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Net.Scripts

Public Class UploadProgressDialog

    Private _restartable As Boolean
    ''' <summary>
    ''' Holds the text the last tick wrote, so a label changed by anything else counts as a new
    ''' message.
    ''' </summary>
    Private _lastAnimatedText As String

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub ProgressTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressTimer.Tick

        ' Static keeps the dot count across ticks.
        Static dotCount As Integer = 0
        Try
            ' Stopping here keeps ticks from overlapping; the Finally block restarts the timer.
            ProgressTimer.Stop()

            If String.IsNullOrEmpty(MessageLabel.Text) Then
                ' Returning still runs Finally, so an empty label keeps the timer polling.
                Return
            End If
            Dim str As String
            Dim labelText As String = MessageLabel.Text
            If labelText <> _lastAnimatedText Then
                ' A new message carries no dots from earlier ticks yet.
                dotCount = 0
            End If
            ' This strips the dots added on the last tick before adding 0 to 3 new ones. For
            ' example, "Uploading.." with dotCount 2 becomes "Uploading...".
            str = labelText.Substring(labelText.Length - dotCount)
            If str = New String("."c, dotCount) Then
                labelText = labelText.Substring(0, labelText.Length - dotCount)
            End If
            dotCount += 1
            ' The count cycles 1, 2, 3, 0, so every fourth tick shows the bare text.
            If dotCount > 3 Then
                dotCount = 0
            End If
            MessageLabel.Text = labelText & New String("."c, dotCount)
            _lastAnimatedText = MessageLabel.Text
        Catch ex As Exception
            MyBase.ShowException(ex)
        Finally
            If _restartable Then
                ProgressTimer.Start()
            End If
        End Try


    End Sub

    Public Sub ProcessStateChanged(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)

        Try
            Select Case e.State
                Case ProcessState.Running
                    ' A running state only updates the transfer line and leaves the dialog open.
                    TransferLabel.Text = String.Format(Me.MessageManager.GetMessage(1507, e.Message))
                Case ProcessState.Failure
                    Dim message As Integer = 1506
                    If e.Exception IsNot Nothing Then
                        If TypeOf e.Exception Is ScriptException Then
                            Dim scriptError As ScriptException = DirectCast(e.Exception, ScriptException)
                            Dim action As ActionEntity = scriptError.Action
                            ' The default failure message is swapped only for a script error
                            ' raised by the action with this identifier.
                            If action IsNot Nothing AndAlso action.Identifier IsNot Nothing AndAlso action.Identifier.Equals("confirm_rom_version") Then
                                message = 1508
                            End If
                        Else
                            ' Only non-script exceptions are traced; script errors are reported
                            ' through the chosen message alone.
                            Midarel.Common.Trace.Write(e.Exception)
                        End If
                    End If
                    ' Clearing the flag before stopping keeps a tick's Finally block from
                    ' restarting the timer.
                    _restartable = False
                    ProgressTimer.Stop()
                    MyBase.MessageManager.Show(message, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                Case ProcessState.Stop
                    _restartable = False
                    ProgressTimer.Stop()
                    MyBase.MessageManager.Show(1505, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
            End Select
        Catch ex As Exception
            MyBase.ShowException(ex)
        End Try

    End Sub

    Public Sub ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

        Try
            ' A percentage outside the bar's range makes the setter throw, which ShowException
            ' reports.
            ProcessProgressBar.Value = e.Percentage
            If Not String.IsNullOrEmpty(e.Message) Then
                ' Restarting the timer gives the new message a full interval before dots appear.
                ProgressTimer.Stop()
                MessageLabel.Text = e.Message
                ' Centres the label horizontally; a 400-pixel form and a 100-pixel label give an X
                ' of 150.
                MessageLabel.Location = New Point(Convert.ToInt32(Me.Width / 2 - MessageLabel.Width / 2), MessageLabel.Location.Y)
                ProgressTimer.Start()
            End If
        Catch ex As Exception
            MyBase.ShowException(ex)
        End Try

    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        BasicStatusBar1.Visible = False
        ' Shrinks the form by the hidden status bar's height so no empty strip remains.
        Me.Height = Me.Height - BasicStatusBar1.Height
        Me.CancelActionButton.Enabled = False
        Me.MessageLabel.Text = String.Empty
        Me.TransferLabel.Text = String.Empty
        Me.RemainingLabel.Text = String.Empty
        _restartable = True
        ProgressTimer.Start()
    End Sub

End Class
