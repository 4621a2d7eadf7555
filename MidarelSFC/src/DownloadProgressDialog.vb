Option Strict On
Option Explicit On

Imports PSC.Framework.Common
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Properties
Imports PSC.Framework.IO
Imports PSC.Framework.Net

Public Class DownloadProgressDialog
    Inherits BaseWindow

#Region "event handler"
    Private _restartable As Boolean
    Private _lastAnimatedText As String
    ''' <summary>
    ''' タイマー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ProgressTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressTimer.Tick
        ' Static keeps the dot count between ticks. It cycles 0,1,2,3,0, so "loading" shows as
        ' "loading.", "loading..", "loading...", then "loading" again.
        Static i As Integer = 0
        Try
            ' The timer is stopped while the tick runs so no tick fires again while the
            ' exception dialog below is open. Finally restarts it only while _restartable is
            ' set.
            ProgressTimer.[Stop]()
            If String.IsNullOrEmpty(MessageLabel.Text) Then
                ' This return still passes through Finally, so the timer keeps running until a
                ' message arrives.
                Return
            End If
            Dim patern As String = MessageLabel.Text
            If patern <> _lastAnimatedText Then
                ' A new message carries no dots from earlier ticks yet.
                i = 0
            End If
            ' This takes the last i characters, which are the dots added on the last tick, so
            ' they are stripped before the next count is appended.
            Dim dot As String = patern.Substring(patern.Length - i)
            If dot.Contains(".") Then
                patern = patern.Substring(0, patern.Length - i)
            End If
            i += 1
            If 3 < i Then
                i = 0
            End If
            MessageLabel.Text = patern + New String("."c, i)
            _lastAnimatedText = MessageLabel.Text
        Catch ex As Exception
            ShowException(ex)
        Finally
            If _restartable Then
                ProgressTimer.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' ダウンロード状態の変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ProcessStateChanged(ByVal sender As Object, ByVal e As ProcessStateChangedEventArgs)
        Try
            Select Case e.State
                Case ProcessState.Downloading
                    ' ダウンロード中表示
                    TransferLabel.Text = String.Format(MessageManager.GetMessage(1905, e.Message))

                Case ProcessState.Completed, ProcessState.Failure
                    ' 終了
                    If e.Exception IsNot Nothing Then
                        Common.Trace.Write(e.Exception)
                    End If
                    ' Completed, Failure and Cancelled close the dialog. The exception of a failed
                    ' run is only traced here, not shown.
                    Me.Close()

                Case ProcessState.Cancelled
                    ' 中止によりdownloadは終了
                    Me.Close()
            End Select
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ダウンロードの進捗処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            ' 新規ダウンロード通知 or 全体の進捗状況の変更
            ProcessProgressBar.Value = e.Percentage
            If Not String.IsNullOrEmpty(e.Message) Then
                ' Restarting the timer after the change gives the new message a full interval
                ' before the dots begin.
                ProgressTimer.[Stop]()
                ' Messageを変更する際センタリング処理を加える
                MessageLabel.Text = e.Message
                ' The text must be set first so the auto-sized width is current. For example,
                ' form width 480 and label width 73 give 240 - 36.5 = 203.5, which
                ' Convert.ToInt32 rounds to 204.
                MessageLabel.Location = New System.Drawing.Point(System.Convert.ToInt32(Me.Width / 2 - MessageLabel.Width / 2), MessageLabel.Location.Y)
                ProgressTimer.Start()
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        ' Hide the status bar
        BasicStatusBar1.Visible = False
        ' The form is shrunk by the hidden bar's height so no empty strip is left.
        Me.Height = Me.Height - BasicStatusBar1.Height
        ' Hide the cancel button
        CancelActionButton.Visible = False

        ' Clear out the labels
        MessageLabel.Text = String.Empty
        TransferLabel.Text = String.Empty
        ' This clears the designer's placeholder texts.
        RemainingLabel.Text = String.Empty

        ' Start the animations
        _restartable = True
        ProgressTimer.Start()

    End Sub
End Class
