' Modal progress window for a long-running process. Two public handlers receive the process's
' state and progress notifications, update the bar and labels, and on Error or Complete show the
' final message and close with Abort or OK. Initialize sets the processing flag and starts a 500
' ms timer that animates trailing dots on the message label. While the flag is set, the timer
' keeps restarting and the user cannot close the window, so the flag must be cleared before the
' code closes the form.
Option Strict On
Imports PSC.Framework.UI.Forms.Control

Public Class ProcessProgressDialog
    Inherits Midarel.SFC.BaseWindow


#Region " CONSTRACTOR "

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

#Region " PROPERTY "

    Public WriteOnly Property Message() As String
        Set(ByVal value As String)
            MessageLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' True from Initialize until an Error or Complete state arrives; the closing guard and the
    ''' timer restart both read it.
    ''' </summary>
    Private _processing As Boolean = False

    Public Property Processing() As Boolean
        Get
            Return _processing
        End Get
        Set(ByVal value As Boolean)
            _processing = value
        End Set
    End Property

    ''' <summary>
    ''' Set this before any percentage above the bar's current maximum arrives, or the assignment in
    ''' ProgressChanged fails.
    ''' </summary>
    Public WriteOnly Property MaxPercentage() As Integer
        Set(ByVal value As Integer)
            ProcessProgressBar.Maximum = value
        End Set
    End Property

#End Region

#Region " EVENT HOOOK "

    Private Sub ProgressDialog_FormClosing( _
       ByVal sender As Object, _
       ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        If (e.CloseReason = CloseReason.UserClosing) AndAlso _
            _processing Then
            '処理中は閉じれない様にする
            e.Cancel = True

        End If

    End Sub

    Private Sub ProgressTimer_Tick( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ProgressTimer.Tick

        ' Number of dots currently appended, cycling 1, 2, 3, 0; Static keeps the count across
        ' ticks.
        Static _index As Integer = 0

        Try
            ' The timer is paused for the tick and restarted in Finally only while processing, so
            ' ticks never overlap and the animation stops with the process; the early Return below
            ' still runs Finally.
            ProgressTimer.Stop()

            If String.IsNullOrEmpty(MessageLabel.Text) Then
                Return
            End If

            Dim _messageText As String = MessageLabel.Text

            If (_index > _messageText.Length) Then _index = 0

            ' For "Loading" with _index 2 the label reads "Loading..", so the last two characters
            ' contain a dot and are cut back to "Loading" before the next count, 3, adds "...";
            ' after 3 the count wraps to 0 and the bare text shows.
            Dim _messageEdge As String = _
                _messageText.Substring(_messageText.Length - _index)

            If _messageEdge.Contains(".") Then
                _messageText = _messageText.Substring(0, _messageText.Length - _index)
            End If

            _index += 1

            If (_index > 3) Then _index = 0

            MessageLabel.Text = _messageText & New String("."c, _index)

            Update()

        Catch ex As Exception
            ShowException(ex)

        Finally
            'For UI Timeout when Thread function
            If (_processing) Then ProgressTimer.Start()
        End Try

    End Sub

    Public Sub ProcessStateChanged( _
        ByVal sender As Object, _
        ByVal e As ProcessStateChangedEventArgs)

        Try
            Select Case e.State
                Case ProcessState.Ready
                    MessageLabel.Text = e.Message

                Case ProcessState.Error
                    Dim _icon As MessageBoxIcon = _
                        MessageBoxIcon.Exclamation

                    If e.Exception IsNot Nothing Then
                        Midarel.Common.Trace.Write(e.Exception)
                        _icon = MessageBoxIcon.Error
                    End If

                    ' Cleared before Close so the FormClosing guard does not cancel this close.
                    _processing = False

                    ProgressTimer.Stop()

                    If Not (String.IsNullOrEmpty(e.Message)) Then
                        MessageBox.Show( _
                            e.Message, Text, MessageBoxButtons.OK, _icon)
                    End If

                    DialogResult = DialogResult.Abort
                    Close()

                Case ProcessState.Complete
                    _processing = False

                    ProgressTimer.Stop()

                    If Not (String.IsNullOrEmpty(e.Message)) Then
                        MessageBox.Show( _
                            e.Message, Text, MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                    End If

                    DialogResult = Windows.Forms.DialogResult.OK
                    Close()

            End Select

            Update()

        Catch ex As Exception
            ShowException(ex)

        End Try

    End Sub

    Public Sub ProgressChanged( _
        ByVal sender As Object, _
        ByVal e As ProgressChangedEventArgs)

        Try
            ProcessProgressBar.Value = e.Percentage

            If Not (String.IsNullOrEmpty(e.Message)) Then
                ProcessLabel.Text = e.Message
            End If

            Update()

        Catch ex As Exception
            ShowException(ex)

        End Try

    End Sub

    Protected Overrides Sub Initialize()

        MyBase.Initialize()

        BasicStatusBar1.Visible = False
        With ProgressTimer
            .Interval = 500
        End With

        _processing = True
        ProgressTimer.Start()

    End Sub

#End Region

End Class
