' Runs a repeating pulse check against a target device from a Windows Forms window. The user picks
' a system type and model, which fills in a default IP address, can test that address with an
' on-demand ping, and then starts a run that writes results through PulseCheckFileManager into a
' file chosen in a save dialog. Start calls Execute once, and each Completed or Failure status
' re-arms GetDataTimer with the chosen interval in minutes; its tick calls Execute again, so
' collections repeat until Stop. The IsRunning setter switches the settings panel, the start and
' stop buttons and the menus together, and the window refuses to close while it is true.
' _pulseCheckList, _startTime and _outputPath are kept between runs, so a later Start can continue
' the same output file.
Imports System.Text
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Manager

''' <summary>
''' パルスチェックウィンドウ
''' </summary>
''' <remarks></remarks>
Public Class PulseCheckWindow
    Inherits BaseWindow


    '時間設定の最大値
    Private Const MaxTimeSpan As Integer = 60
    '時間設定の最低値
    Private Const MinTimeSpan As Integer = 5
    '時間設定のデフォルト値
    Private Const DefaultTimeSpan As Integer = 20
    '1分をミリ秒に直したもの
    Private Const OneMinuteToMs As Integer = 60 * 1000

    ''' <summary>
    ''' システムタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Private _systemType As SystemTypes = Midarel.SystemTypes.PC
    ''' <summary>
    ''' サーバタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Private _serverType As ServerTypes = ServerTypes.N650
    ''' <summary>
    ''' システムモデルNo
    ''' </summary>
    ''' <remarks></remarks>
    Private _systemModelNo As Integer = 0
    ''' <summary>
    ''' 出力先
    ''' </summary>
    ''' <remarks></remarks>
    Private _outputPath As String = String.Empty
    ''' <summary>
    ''' ワークディレクトリ
    ''' </summary>
    ''' <remarks></remarks>
    Private _workDirectory As String = String.Empty
    ''' <summary>
    ''' 開始時間
    ''' </summary>
    ''' <remarks></remarks>
    Private _startTime As DateTime
    ''' <summary>
    ''' 実行中かどうか（true:実行中。false:実行されていない）
    ''' </summary>
    ''' <remarks></remarks>
    Private _isRunning As Boolean = False
    ''' <summary>
    ''' 実行間隔
    ''' </summary>
    ''' <remarks></remarks>
    Private _timeSpanMinute As Integer = DefaultTimeSpan
    ''' <summary>
    ''' デバッグウィンドウ
    ''' </summary>
    ''' <remarks></remarks>
    Private _debug As DebugWindow
    ''' <summary>
    ''' ファイルマネージャ
    ''' </summary>
    ''' <remarks></remarks>
    Private _fileManager As PulseCheckFileManager
    ''' <summary>
    ''' パルス結果一覧
    ''' </summary>
    ''' <remarks></remarks>
    Private _pulseCheckList As List(Of PulseCheckEntity)

    ''' <summary>
    ''' 実行中かどうか（true:実行中。false:実行されていない）
    ''' </summary>
    ''' <value></value>
    ''' <returns>実行中の場合、true。それ以外、false</returns>
    ''' <remarks></remarks>
    Private Property IsRunning() As Boolean
        Get
            Return _isRunning
        End Get
        Set(ByVal value As Boolean)

            ' The flag is stored first because every control state below is derived from it. While
            ' a run is active only Stop stays enabled, so the interval and target cannot change
            ' mid-run.
            _isRunning = value

            '設定用パネルを無効化
            Me.SettingPanel.Enabled = Not _isRunning
            '開始のツールバーを有効化
            Me.StartToolStripButton.Enabled = Not _isRunning
            '停止のツールバーを無効化
            Me.StopToolStripButton.Enabled = _isRunning
            '開始のメニューを有効化
            Me.OperationStartToolStripMenuItem.Enabled = Not _isRunning
            '停止のメニューを無効化
            Me.OperationStopToolStripMenuItem.Enabled = _isRunning
            '閉じるメニューを無効化
            Me.FileExitToolStripMenuItem.Enabled = Not _isRunning
            '時間設定のコンボボックスを無効化
            Me.TimeSpanToolStripComboBox.Enabled = Not _isRunning

        End Set
    End Property

#Region "プロパティ"

    ''' <summary>
    ''' 秘密モードかどうか
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public Property IsSecretMode() As Boolean = False

    ''' <summary>
    ''' 最低時間
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property GetMinTimeSpan() As Integer
        Get
            ' Exposes the lower bound that the Leave handler uses when it clamps the interval.
            Return MinTimeSpan
        End Get
    End Property
#End Region

#Region "イベント"

    ''' <summary>
    ''' After the window has closed, this disposes the debug window only if secret mode created it
    ''' and it is still alive. It then closes the file manager, which exists only once Start has
    ''' been used.
    ''' </summary>
    Private Sub PulseCheckWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            'デバッグウィンドウが閉じられていないなら
            If _debug IsNot Nothing AndAlso _
               Me._debug.IsDisposed = False Then
                'デバッグウィンドウを閉じる
                _debug.Dispose()
            End If

            If _fileManager IsNot Nothing Then
                _fileManager.Close()
            End If

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Closing is cancelled while a run is active, so the user must Stop first, which writes the
    ''' results and closes the file. Otherwise the handler records whether the window position
    ''' should be saved, which it skips when the window is minimized.
    ''' </summary>
    Private Sub PulseCheckWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Me.IsRunning Then
                e.Cancel = True
                Exit Sub
            End If


            '最小化されていないなら設定を保存する
            Me.SavePosition = Me.WindowState <> FormWindowState.Minimized

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

#Region "メニュー"

    ''' <summary>
    ''' ファイルを閉じるメニューがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub FileCloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExitToolStripMenuItem.Click
        'ウィンドウを閉じる
        Me.Close()
    End Sub

    ''' <summary>
    ''' 開始のメニューがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub OperationStartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperationStartToolStripMenuItem.Click
        '開始ボタンをクリックする
        StartButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 停止のメニューがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub OperationStopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperationStopToolStripMenuItem.Click
        '停止ボタンをクリックする
        StopButton_Click(sender, e)
    End Sub

#End Region

#Region "ツールバー"

    ''' <summary>
    ''' 開始ボタンがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub StartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartToolStripButton.Click
        '開始ボタンをクリックする
        StartButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 停止ボタンがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub StopToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripButton.Click
        '停止ボタンをクリックする
        StopButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Stores the picked interval in minutes. Text that does not parse leaves value at 0, which is
    ''' stored as is; the range check happens only in the Leave handler.
    ''' </summary>
    Private Sub TimeSpanToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeSpanToolStripComboBox.SelectedIndexChanged
        Try

            Dim value As Integer = 0
            Integer.TryParse(Me.TimeSpanToolStripComboBox.Text, value)
            _timeSpanMinute = value


        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' どの文字が入力されたかを取得
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimeSpanToolStripComboBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TimeSpanToolStripComboBox.KeyPress
        Try
            ' Lets through only the digits 0 to 9, backspace and character code 46. Any other key
            ' is marked handled so it never reaches the box. Text that arrives without a key press
            ' is checked again in TextUpdate and Leave.
            Select Case e.KeyChar
                Case "1"c
                Case "2"c
                Case "3"c
                Case "4"c
                Case "5"c
                Case "6"c
                Case "7"c
                Case "8"c
                Case "9"c
                Case "0"c
                Case Convert.ToChar(8) 'バックスペース
                Case Convert.ToChar(46)
                Case Else
                    e.Handled = True
            End Select

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub TimeSpanToolStripComboBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeSpanToolStripComboBox.Leave
        Try

            Dim value As Integer = 0
            ' Text that is not an integer is replaced by the last accepted interval, and nothing
            ' else changes.
            If Integer.TryParse(Me.TimeSpanToolStripComboBox.Text, value) = False Then
                Me.TimeSpanToolStripComboBox.Text = _timeSpanMinute.ToString()
                Exit Sub
            End If

            ' Clamps the value into MinTimeSpan..MaxTimeSpan and writes any corrected number back
            ' to the box. For example, 90 becomes 60, 3 becomes 5, and 20 is kept unchanged.
            Select Case True
                Case value > MaxTimeSpan
                    value = MaxTimeSpan
                    Me.TimeSpanToolStripComboBox.Text = value.ToString()
                Case value < Me.GetMinTimeSpan
                    value = Me.GetMinTimeSpan
                    Me.TimeSpanToolStripComboBox.Text = value.ToString()
                Case Else
            End Select
            _timeSpanMinute = value

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 入力された数値をチェックする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimeSpanToolStripComboBox_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeSpanToolStripComboBox.TextUpdate
        Try
            ' Checks each edit as it happens. Empty text is allowed so the user can clear the box
            ' and retype, but non-empty text that is not an integer is replaced at once by the
            ' current interval.
            If String.IsNullOrEmpty(Me.TimeSpanToolStripComboBox.Text) = False Then
                Dim temp As String = Me.TimeSpanToolStripComboBox.Text
                Dim value As Integer = 0
                If Integer.TryParse(temp, value) = False Then
                    Me.TimeSpanToolStripComboBox.Text = _timeSpanMinute.ToString()
                End If
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

#End Region

#Region "IPアドレスNetworkBox"

    ''' <summary>
    ''' Each field edit in the address box reruns validation, so ping and start availability follow
    ''' the typing without waiting for focus to leave.
    ''' </summary>
    Private Sub IpAddressNetworkBox_FieldChanged(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs) Handles IpAddressNetworkBox.FieldChanged
        IpAddressNetworkBox_Validated(sender, e)
    End Sub

    Private Sub IpAddressNetworkBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IpAddressNetworkBox.KeyDown

        ' Enter acts as a shortcut for Ping, but only when the current text has already been
        ' judged a valid address.
        If e.KeyCode = Keys.Enter AndAlso PingButton.Enabled = True Then
            PingButton.PerformClick()
        End If

    End Sub

    Private Sub IpAddressNetworkBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles IpAddressNetworkBox.Validated
        Try
            Try
                ' Ping is allowed only when the text parses as an IP address; the parsed value
                ' itself is discarded.
                Me.PingButton.Enabled = System.Net.IPAddress.TryParse(Me.IpAddressNetworkBox.Text, Nothing)
            Catch ex As Exception
                Me.ShowException(ex)
            End Try
        Finally
            ' Runs in Finally so the start controls are recomputed even if the check above threw,
            ' which keeps them in step with the ping button.
            Me.ChangeStartEnabled()
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' pingボタンがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub PingButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PingButton.Click
        ' The whole form is disabled before the worker starts, so no other action can run while
        ' the ping is in progress. RunWorkerCompleted re-enables the form in its Finally block,
        ' whatever the outcome.
        Try
            'フォームの全コントロールを無効化する
            Me.Enabled = False


            'pingを実行（非同期）
            '実行が終わると、BackgroundWorkerのCopmletedが呼ばれる
            Me.PingBackgroundWorker.RunWorkerAsync(Me.IpAddressNetworkBox.Text)

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' 非同期で実行する処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PingBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs) Handles PingBackgroundWorker.DoWork

        ' Runs on the worker thread. It only builds text and touches no controls, and hands the
        ' finished StringBuilder back through e.Result.
        Dim address As String = e.Argument.ToString()
        Dim builder As New StringBuilder()

        builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1401), address))

        Dim ping As New PSC.Framework.Net.Sockets.Ping()

        '試行回数
        Dim tryCount As Integer = 4
        Dim successCount As Integer = 0

        ' Sends four echo requests, each with a fresh Ping that is disposed right after Send. A
        ' success adds a line with the address, round-trip time and TTL, then waits half a second
        ' before the next try; a failure moves straight on to the next try.
        For i = 1 To tryCount
            Dim result As System.Net.NetworkInformation.PingReply
            Using p As New System.Net.NetworkInformation.Ping()
                result = p.Send(address)
            End Using

            If result.Status = System.Net.NetworkInformation.IPStatus.Success Then
                builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1402), result.Address, result.RoundtripTime, result.Options.Ttl))
                successCount += 1
                System.Threading.Thread.Sleep(500)
            Else
                ' A status value outside the IPStatus enumeration is reported as Unknown, so the
                ' message always comes from an enum name.
                Dim errorMessage As String = If([Enum].IsDefined(GetType(System.Net.NetworkInformation.IPStatus), result.Status), result.Status.ToString(), System.Net.NetworkInformation.IPStatus.Unknown.ToString())
                If String.IsNullOrEmpty(errorMessage) = False Then
                    Dim length As Integer = errorMessage.Length - 1
                    ' Splits the enum name into words by inserting a space before inner capitals
                    ' and stepping past the inserted space; for example, TimedOut becomes Timed
                    ' Out, and a period is then appended.
                    For ii = 1 To length
                        If Char.IsUpper(errorMessage(ii)) Then
                            errorMessage = errorMessage.Insert(ii, " ")
                            ii += 1
                            length += 1
                        End If
                    Next
                    errorMessage &= "."
                    builder.AppendLine(errorMessage)
                End If
            End If
        Next

        builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1403), address))

        ' Adds the summary line with tries, successes, failures and the failure fraction. With 3
        ' replies out of 4, the fraction is (4 - 3) / 4 = 0.25.
        builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1404), tryCount, successCount, tryCount - successCount, CType((tryCount - successCount) / tryCount, Double)))

        e.Result = builder

    End Sub

    ''' <summary>
    ''' 進捗状況が変化した場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PingBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As ComponentModel.ProgressChangedEventArgs) Handles PingBackgroundWorker.ProgressChanged
        ' Does nothing, and DoWork never reports progress.
        Try

        Catch ex As Exception
            Trace.TraceError(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' 非同期処理が完了した場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub PingBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles PingBackgroundWorker.RunWorkerCompleted
        Try
            ' An exception thrown inside DoWork arrives here as e.Error. It is shown, and the
            ' Finally block still re-enables the form.
            If e.Error IsNot Nothing Then
                '例外が発生していれば表示して終了
                Me.ShowException(e.Error)
                Exit Sub
            End If

            If e.Cancelled = False Then
                'キャンセルされていないならMessageBoxで表示
                MessageBox.Show(Me, e.Result.ToString(), "ping")
            End If

        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            'フォームの全コントロールを有効化
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' データ取得タイマーが経過した場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub GetDataTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetDataTimer.Tick
        ' Each tick starts the next collection. The timer is re-armed by StatusChanged once a
        ' collection completes or fails.
        Try

            Me.Execute()

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' 経過時間を更新するためのタイマー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub StatusBarTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles StatusBarTimer.Tick
        ' Fires every minute, as set in Initialize, to refresh the elapsed time shown in the
        ' status bar.
        Try
            Me.UpdateStatusBarLabel()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 開始ボタンがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub StartButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Moving focus to the sheet first makes an interval box that still holds focus raise
        ' Leave, so its value is clamped before the run uses it.
        Try
            Me.PulseDataSheet.Focus()
            Dim manager As SystemModelDefaultManager
            Dim defaultValues As SystemModelDefault

            Dim disuseDialog As Boolean = False
            ' When an output file is already known from an earlier run, message 1907 asks what to
            ' do. Yes continues with the same file, start time and result list; No goes on to
            ' choose a new file; Cancel returns without starting.
            If String.IsNullOrEmpty(_outputPath) = False Then
                Select Case Me.MessageManager.Show(1907, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Yes
                        disuseDialog = True
                    Case DialogResult.No
                        disuseDialog = False
                    Case DialogResult.Cancel
                        Exit Sub
                End Select
            End If


            ' For a fresh start the user must pick a file, or nothing starts. The result list and
            ' start time are then reset, and the sheet is redrawn from the empty list.
            If disuseDialog = False Then
                '保存先を選択
                Using dialog As New SaveFileDialog()
                    dialog.Filter = Me.MessageManager.GetMessage(19)
                    If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    End If
                    _outputPath = dialog.FileName
                End Using

                _pulseCheckList = New List(Of PulseCheckEntity)()
                _startTime = DateTime.Now

                Dim sheet As New PulseDataSheets(Me.PulseDataSheet, _pulseCheckList)
                sheet.SetValue()
            End If

            manager = New SystemModelDefaultManager()
            ' The template path comes from the defaults for the selected system type and model
            ' number, so the combo box handlers must have set both before Start.
            defaultValues = manager.GetSystemModelDefault(_systemType, Me._systemModelNo, True)


            ' The continue flag and start time are passed to the file manager. In continue mode,
            ' _startTime still holds the value from the first run.
            _fileManager = New PulseCheckFileManager(_outputPath, disuseDialog, _startTime)
            _fileManager.Load(defaultValues.GetTemplateFullPath())

            ' Controls are locked and the status timer is started before the first Execute, so
            ' elapsed time begins updating from the start.
            Me.IsRunning = True

            Me.StatusBarTimer.Start()

            ' The first collection runs immediately instead of waiting one interval for
            ' GetDataTimer.
            Me.Execute()

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 停止ボタンがクリックされた場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' Both timers are stopped before IsRunning is cleared, so no further Execute or label
            ' refresh follows. UpdateStatusBarLabel then sees the stopped state and clears the
            ' label and tooltips.
            Me.GetDataTimer.Stop()
            Me.StatusBarTimer.Stop()

            Me.IsRunning = False

            Me.UpdateStatusBarLabel()

            ' Writes the accumulated results and closes the file. Stop is enabled only through
            ' IsRunning, which Start sets after creating _fileManager.
            _fileManager.WritePulseResult(_pulseCheckList)
            _fileManager.Close()

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub



    ''' <summary>
    ''' 対象システムタイプのコンボボックスの値が変更された場合
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub TargetSystemComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Switching the system type rebuilds the model list, and the gateway box is disabled
            ' for CLE systems.
            _systemType = CType(TargetSystemComboBox.SelectedValue, SystemTypes)

            'コンボボックスのデータソースを変更
            ChangeModelName()

            Me.GatewayNetworkBox.Enabled = (_systemType <> SystemTypes.CLE)

        Catch Ex As Exception
            ShowException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' モデルコンボボックス変更時のイベント
    ''' </summary>
    ''' <param name="sender">イベントセンダー</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub TargetSystemModelComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            'コンボボックスのデータソースは、CorrespondenceModel
            If (TypeOf (Me.TargetSystemModelComboBox.SelectedValue) Is CorrespondenceModel) = False Then
                Exit Sub
            End If
            Dim entity As CorrespondenceModel = CType(Me.TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)

            'モデルテーブル名を設定
            _systemModelNo = entity.No
            ' Remembers the model number and server type, then fills the address box with that
            ' model's default IP address.
            _serverType = entity.TargetServerType

            Dim manager As New SystemModelDefaultManager()
            Dim systemModel As SystemModelDefault = manager.GetSystemModelDefault(_systemType, _systemModelNo, True)

            Me.IpAddressNetworkBox.Text = systemModel.DefaultIpAddress

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
#End Region

#Region "GetDataStatusChanged"

    ''' <summary>
    ''' ScriptProcessor.OnStatusChanged
    ''' </summary>
    ''' <param name="sender">イベントセンダ</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub StatusChanged(ByVal sender As Object, ByVal e As PSC.Framework.Net.Scripts.StatusChangedEventArgs)
        ' When a collection completes, the sheet is redrawn from the shared list and the history
        ' is written. On failure, the exception is traced and message 1904 is shown. In both cases
        ' GetDataTimer is re-armed with the current interval, so the next run is counted from this
        ' point: 20 minutes gives 20 × 60,000 = 1,200,000 ms. Disconnected and other events do
        ' nothing.
        Try

            Select Case CType(e.EventType, StatusEventTypes)
                Case StatusEventTypes.Disconnected
                    '切断時
                    '処理なし
                Case StatusEventTypes.Completed
                    '完了時

                    Dim sheet As New PulseDataSheets(Me.PulseDataSheet, _pulseCheckList)
                    sheet.SetValue()

                    _fileManager.WritePulseHistory(_pulseCheckList)

                    Me.GetDataTimer.Interval = OneMinuteToMs * _timeSpanMinute
                    Me.GetDataTimer.Start()
                Case StatusEventTypes.Failure
                    '失敗時
                    Midarel.Common.Trace.Write(e.Exception)

                    Me.ShowMessage(1904, MessageBoxIcon.Error)

                    Me.GetDataTimer.Interval = OneMinuteToMs * _timeSpanMinute
                    Me.GetDataTimer.Start()
                Case Else
            End Select
        Catch Ex As Exception
            Me.ShowException(Ex)
        End Try
    End Sub


#End Region

    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        Me.PulseDataSheet.SheetSetting = Me.SheetSetting

        ' Both timers begin stopped. The status timer ticks every minute, which matches the minute
        ' resolution of the elapsed-time display.
        Me.GetDataTimer.Stop()
        Me.StatusBarTimer.Stop()

        Me.TimeSpanToolStripComboBox.Text = DefaultTimeSpan.ToString()
        Me.StatusBarTimer.Interval = OneMinuteToMs

        'ピンボタンを押せない状態に
        Me.PingButton.Enabled = False
        '開始を押せない状態に
        Me.StartToolStripButton.Enabled = False
        '停止を押せない状態に
        Me.StopToolStripButton.Enabled = False
        '開始を押せない状態に
        Me.OperationStartToolStripMenuItem.Enabled = False
        '停止を押せない状態に
        Me.OperationStopToolStripMenuItem.Enabled = False

        'コンボボックスのデータソースを設定
        TargetSystemComboBox_SelectedIndexChanged(Nothing, Nothing)
        ' The two handlers are called directly in this order. The system type handler fills the
        ' model list first, and the model handler then sets the default address from the selected
        ' model.
        TargetSystemModelComboBox_SelectedIndexChanged(Nothing, Nothing)

        ' The handlers are attached only now, so the combo box changes made during setup do not
        ' run them a second time.
        AddHandler Me.TargetSystemComboBox.SelectedIndexChanged, New EventHandler(AddressOf Me.TargetSystemComboBox_SelectedIndexChanged)
        AddHandler Me.TargetSystemModelComboBox.SelectedIndexChanged, New EventHandler(AddressOf Me.TargetSystemModelComboBox_SelectedIndexChanged)


        ' In secret mode a debug window is opened alongside this one; FormClosed disposes it.
        If IsSecretMode = True Then
            _debug = New DebugWindow()
            _debug.Show()
        End If
    End Sub

    ''' <summary>
    ''' モデルの名称を変更する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeModelName()

        ' The model combo is enabled only when the system type has more than one model. With a
        ' single model, the binding shows that entry and no default is applied.
        Dim entity As CorrespondenceModelCollection = Parameter.SystemModelNameEntity.GetCorrespondenceModelCollection(_systemType)

        Me.TargetSystemModelComboBox.DataSource = entity.ToList()
        Me.TargetSystemModelComboBox.DisplayMember = "ModelName"

        Me.TargetSystemModelComboBox.Enabled = (entity.Count > 1)

        If Me.TargetSystemModelComboBox.Enabled Then
            SetModelName(entity.GetDefaultModel())
        End If

    End Sub

    ''' <summary>
    ''' 設定モデルをセットする
    ''' </summary>
    ''' <param name="setModel"></param>
    ''' <remarks></remarks>
    Private Sub SetModelName(ByVal setModel As CorrespondenceModel)
        ' Selects the entry whose No matches. If the model is Nothing or no entry matches, the
        ' selection stays as the binding left it.
        If setModel Is Nothing Then Exit Sub
        Dim collection As List(Of CorrespondenceModel) = CType(Me.TargetSystemModelComboBox.DataSource, List(Of CorrespondenceModel))

        For i As Integer = 0 To collection.Count - 1
            Dim model As CorrespondenceModel = collection(i)

            If model.No = setModel.No Then
                Me.TargetSystemModelComboBox.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' メニューやツールバーの開始を制御するため
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeStartEnabled()

        ' Start is allowed only when a system type is selected and the current address has enabled
        ' Ping.
        Dim flag As Integer = If(Me.TargetSystemComboBox.SelectedIndex <> -1 AndAlso Me.PingButton.Enabled, 1, 0)

        Dim enabled As Boolean = (flag <> 0)
        'ツールバーの開始を制御
        Me.StartToolStripButton.Enabled = enabled
        'メニューバーの開始を制御
        Me.OperationStartToolStripMenuItem.Enabled = enabled

    End Sub

    ''' <summary>
    ''' 経過時間を更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateStatusBarLabel()
        ' Elapsed time is shown as total hours and minutes since _startTime. For example, 1 day 2
        ' h 5 min gives 26 and 05, joined with the invariant time separator into 26:05. Message
        ' 1908 combines the start time, elapsed time and output path.
        If Me.IsRunning Then
            Dim dtFmt As System.Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.InvariantInfo

            Dim now As DateTime = System.DateTime.Now

            Dim span As TimeSpan = now.Subtract(_startTime)

            Dim time As String = String.Format("{0:00}{2}{1:00}", span.Days * 24 + span.Hours, span.Minutes, dtFmt.TimeSeparator)


            Me.StatusBarLabel.Text = Me.MessageManager.GetMessage(1908, _startTime.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture), time, _outputPath)

            'tooltipTextを設定
            Me.StatusBarToolTip.SetToolTip(Me.StatusBarLabel, Me.StatusBarLabel.Text)
            ' The same text is set as a tooltip on both the label and the status bar, so a long
            ' path that is cut off in the label can still be read.
            Me.StatusBarToolTip.SetToolTip(Me.BasicStatusBar1, Me.StatusBarLabel.Text)

        Else
            ' When not running, the label is emptied and all tooltips are removed.
            Me.StatusBarLabel.Text = String.Empty
            Me.StatusBarToolTip.RemoveAll()
        End If
    End Sub
End Class
