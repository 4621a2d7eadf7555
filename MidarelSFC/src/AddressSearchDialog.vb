''' <summary>
''' Runs a multicast device search on a background worker and writes the found device's primary
''' address into the IP address box. The search button disables the form and starts the worker. The
''' completion handler reports any error, fills the box only when a non-empty result arrives, and
''' re-enables the form in its Finally block. Initialize hides the status bar after the base setup
''' runs.
''' </summary>
Public Class AddressSearchDialog
    Inherits BaseWindow

    ''' <summary>
    ''' デバイス検索開始ボタンがクリックされた際に実行される処理です.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DeviceSearchButton_Click(sender As Object, e As EventArgs) Handles DeviceSearchButton.Click
        Try
            ' Disabling the form stops a second click while the worker is busy, when
            ' RunWorkerAsync would throw.
            Me.Enabled = False
            DeviceSearchBackgroundWorker.RunWorkerAsync()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' バックグラウンドワーカー実行時に実行される処理です.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DeviceSearchBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles DeviceSearchBackgroundWorker.DoWork
        ' This runs on the worker thread, so it touches no controls and hands its value back
        ' through e.Result.
        Dim deviceAddress As Connects.DeviceAddress = New SFC.Connects.MulticastSearcher().Execute()
        ' An empty string means no device was found, and the completion handler then leaves the
        ' box unchanged.
        e.Result = If(deviceAddress Is Nothing, String.Empty, deviceAddress.PrimaryAddress.ToString)
    End Sub

    ''' <summary>
    ''' バックグラウンドワーカー処理状態変更時に実行される処理です.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DeviceSearchBackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles DeviceSearchBackgroundWorker.ProgressChanged
        Try
        Catch ex As Exception
            Trace.TraceError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' バックグラウンドワーカー処理完了時に呼ばれます.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DeviceSearchBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DeviceSearchBackgroundWorker.RunWorkerCompleted
        Try
            ' Exceptions thrown in DoWork arrive here, and reading e.Result in that case would
            ' throw again.
            If e.Error IsNot Nothing Then
                ShowException(e.Error)
                Return
            End If
            If Not e.Cancelled Then
                If Not String.IsNullOrEmpty(e.Result.ToString) Then
                    IpAddressNetworkBox.Text = e.Result.ToString
                End If
            End If
        Catch ex As Exception
            ShowException(ex)
        Finally
            ' This also runs after the early Return on error, so the form never stays disabled
            ' after completion.
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' 終了ボタンクリック時の処理です.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Me.BasicStatusBar1.Visible = False
    End Sub
End Class
