''' <summary>
''' 設定ダウンロード画面クラス
''' </summary>
Public Class SettingDownloadWindow
    Inherits Midarel.SFC.BaseWindow

#Region "Field"
    ''' <summary>デバック処理用画面</summary>
    Private _debug As DebugWindow
#End Region

#Region "Public Property"
    <System.ComponentModel.Browsable(False)> _
    Public Property IsSecretMode As Boolean = False

    ''' <summary>ダウンロードパス</summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property DownloadSettingFilePath As String = String.Empty

    ''' <summary>ダウンロードした設定情報</summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property DownloadSettings As Midarel.Entity.Settings = Nothing
#End Region

#Region "Event"
    ''' <summary>
    ''' Disposes the debug window that Initialize creates only in secret mode; the IsDisposed check
    ''' skips the call when that window has already been closed and disposed on its own.
    ''' </summary>
    Private Sub CompliantUploadWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If _debug IsNot Nothing AndAlso Not _debug.IsDisposed Then
                _debug.Dispose()
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' フォルダ選択ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DownloadFolderBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DownloadFolderBrowseButton.Click
        Try
            'フォームを構築する
            Using frm As New System.Windows.Forms.FolderBrowserDialog()
                'ダウンロード先フォルダの選択をダイアログで行う 
                frm.Description = Me.MessageManager.GetMessage(903)
                ' Starts the dialog at the folder already typed, so reopening the browser keeps
                ' the current choice.
                frm.SelectedPath = DownloadFolderTextBox.Text

                ' Only an OK result overwrites the text box; on cancel the old path stays, and the
                ' Finally block still re-checks the download button against it.
                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    DownloadFolderTextBox.Text = frm.SelectedPath
                End If
            End Using
        Catch ex As Exception
            ShowException(ex)
        Finally
            'ボタン状態を更新する
            CheckDownloadEnabled()
        End Try
    End Sub

    ''' <summary>
    ''' 対象システム選択が変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TargetSystemComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Returns while SelectedValue is not a boxed Integer, for example Nothing when no
            ' system is selected; the Finally block still runs CheckDownloadEnabled.
            If Not TypeOf TargetSystemComboBox.SelectedValue Is Integer Then
                Return
            End If
            ' Rebuilds the model list for the new system and passes True so the collection's
            ' default model gets selected.
            ChangeModelName(True)

        Catch ex As Exception
            ShowException(ex)
        Finally
            'ボタン状態を更新する
            CheckDownloadEnabled()
        End Try
    End Sub

    ''' <summary>
    ''' 対象システムのシステムデフォルト 選択が変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TargetSystemModelComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Try
                ' Skips the lookup when the selected item is not a CorrespondenceModel, such as
                ' when the list is empty.
                If Not TypeOf TargetSystemModelComboBox.SelectedValue Is Entity.CorrespondenceModel Then
                    Return
                End If
                Dim selectModel As Entity.CorrespondenceModel
                selectModel = DirectCast(TargetSystemModelComboBox.SelectedValue, Entity.CorrespondenceModel)
                Dim manager As New Manager.SystemModelDefaultManager()
                ' Loads the default record for the chosen system type and model number, which
                ' supplies the address that is put into the IP box.
                Dim systemModelDefaultEntity As Entity.SystemModelDefault = manager.GetSystemModelDefault(selectModel.SystemType, selectModel.No, True)

                'サーバ設定の場合IPアドレス変更不可
                Select Case systemModelDefaultEntity.SystemType
                    Case SystemTypes.BasicSettingServer
                        Select Case systemModelDefaultEntity.ServerType
                            ' This server type takes the second entry of DefaultAddress and always
                            ' stays editable, unlike the other server types.
                            Case ServerTypes.TZ4CM3
                                IpAddressNetworkBox.Text = systemModelDefaultEntity.DefaultAddress(1)
                                IpAddressNetworkBox.Enabled = True
                            Case Else
                                IpAddressNetworkBox.Text = systemModelDefaultEntity.DefaultAddress(0)
                                'サーバの標準値はシークレットのみ変更可能とする
                                IpAddressNetworkBox.Enabled = IsSecretMode
                        End Select
                    Case SystemTypes.WebConfig
                        IpAddressNetworkBox.Text = systemModelDefaultEntity.DefaultAddress(0)
                        'Webは標準値はシークレットのみ変更
                        IpAddressNetworkBox.Enabled = IsSecretMode
                    ' Every other system type uses the single DefaultIpAddress and stays editable
                    ' whatever the mode.
                    Case Else
                        IpAddressNetworkBox.Text = systemModelDefaultEntity.DefaultIpAddress
                        IpAddressNetworkBox.Enabled = True
                End Select
            Catch ex As Exception
                ShowException(ex)
            End Try
        Finally
            'ボタン状態を更新する
            CheckDownloadEnabled()
        End Try
    End Sub

    Private Sub IpAddressNetworkBox_FieldChanged(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs) Handles IpAddressNetworkBox.FieldChanged
        ' Forwards each field edit to the Validated logic, so the Ping and Download buttons follow
        ' the address while it is typed, not only when focus leaves the box.
        IpAddressNetworkBox_Validated(sender, e)
    End Sub

    Private Sub IpAddressNetworkBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IpAddressNetworkBox.KeyDown
        ' Enter starts a ping only when the current text already parsed as an address.
        If e.KeyCode = Keys.Enter AndAlso PingButton.Enabled Then
            PingButton.PerformClick()
        End If
    End Sub

    Private Sub IpAddressNetworkBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IpAddressNetworkBox.Validated
        Try
            Try
                '有効アドレスの確認を行う
                PingButton.Enabled = System.Net.IPAddress.TryParse(Me.IpAddressNetworkBox.Text, Nothing)
            Catch ex As Exception
                ShowException(ex)
            End Try
        Finally
            'ボタン状態を更新する 
            CheckDownloadEnabled()
        End Try
    End Sub

    Private Sub PingButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PingButton.Click
        Try
            ' Disables the whole form while the worker runs; RunWorkerCompleted turns it back on
            ' in its Finally block.
            Me.Enabled = False
            'ピング送信
            Me.PingBackgroundWorker.RunWorkerAsync(Me.IpAddressNetworkBox.Text)

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread: sends four echo requests in turn, builds a text report and hands
    ''' it back through e.Result.
    ''' </summary>
    Private Sub PingBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles PingBackgroundWorker.DoWork
        Dim ipAddress As String = e.Argument.ToString()

        Const sendCount As Integer = 4
        Dim successCount As Integer = 0
        Dim result As New Text.StringBuilder()

        '送信開始表示
        result.AppendLine( _
            String.Format(Me.MessageManager.GetMessage(1401), ipAddress))

        Dim ping As New PSC.Framework.Net.Sockets.Ping()
        For index As Integer = 1 To sendCount
            Dim reply As System.Net.NetworkInformation.PingReply
            ' Each request uses a new Ping instance that is disposed right after Send returns.
            Using sendPing As New System.Net.NetworkInformation.Ping()
                reply = sendPing.Send(ipAddress)
            End Using
            If reply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                result.AppendLine( _
                    String.Format(Me.MessageManager.GetMessage(1402), _
                        reply.Address.ToString(), reply.RoundtripTime, _
                        reply.Options.Ttl))

                'Pingに成功した場合
                successCount += 1
                ' Waits half a second only after a successful reply; a failed request moves
                ' straight on to the next send.
                Threading.Thread.Sleep(500)
            Else
                ' Status values that the IPStatus enum does not define are reported as Unknown;
                ' otherwise the enum name is used.
                Dim failedMessage As String = _
                    CType(IIf(System.Enum.IsDefined(GetType(System.Net.NetworkInformation.IPStatus), reply.Status), _
                        reply.Status.ToString(), System.Net.NetworkInformation.IPStatus.Unknown.ToString()), String)

                'Pingの応答ステータスが失敗のとき
                If Not String.IsNullOrEmpty(failedMessage) Then
                    ' Puts a space before each capital after the first character to turn the
                    ' status name into words, e.g. TimedOut (length 8, loop 1 to 7) gets a space
                    ' at index 5, becoming Timed Out, then a period is added.
                    Dim lastIndex As Integer = failedMessage.Length - 1
                    For i As Integer = 1 To lastIndex
                        If Char.IsUpper(failedMessage(i)) Then
                            failedMessage = failedMessage.Insert(i, " ")
                            ' Steps past the inserted space so the same capital is not matched
                            ' again on the next pass.
                            i += 1
                            lastIndex += 1
                        End If
                    Next
                    failedMessage += "." 'Statusは単語なので、文にする
                    result.AppendLine(failedMessage)
                End If
            End If
        Next

        '結果表示
        result.AppendLine( _
            String.Format(Me.MessageManager.GetMessage(1403), ipAddress))
        ' The fourth argument is the loss ratio as a fraction, e.g. one success out of four gives
        ' 3 / 4 = 0.75.
        result.AppendLine( _
            String.Format(Me.MessageManager.GetMessage(1404), _
                sendCount, successCount, sendCount - successCount, _
                CType(sendCount - successCount, Double) / CType(sendCount, Double)))

        ' RunWorkerCompleted casts this back to StringBuilder to show the report.
        e.Result = result
    End Sub

    Private Sub PingBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles PingBackgroundWorker.ProgressChanged
        Try
        Catch ex As Exception
            Trace.TraceError(ex.ToString())
        End Try
    End Sub

    Private Sub PingBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles PingBackgroundWorker.RunWorkerCompleted
        Try
            '例外があった場合
            If e.Error IsNot Nothing Then
                ' A worker exception is shown here instead of the report, and the Finally block
                ' still re-enables the form.
                Me.ShowException(e.Error)
                Return
            End If

            'アボートした場合
            If e.Cancelled Then
                Return
            End If
            ' Shows the whole report in one message box titled ping, owned by this form.
            System.Windows.Forms.MessageBox.Show(Me, CType(e.Result, Text.StringBuilder).ToString(), "ping")
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            ' Runs on every path, including the early returns, so the form is never left disabled
            ' after the worker ends.
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>状態変更通知処理</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub StatusChanged(ByVal sender As Object, ByVal e As PSC.Framework.Net.Scripts.StatusChangedEventArgs)
        Try
            Select Case e.EventType
                Case EventTypeKind.Accepted 'Not Use
                Case EventTypeKind.Connected 'Not Use
                Case EventTypeKind.Disconnected 'Not Use
                ' On completion, the path named by the device's SettingFileInfo parameter is
                ' resolved inside the download folder, the settings file is read and checked, the
                ' def folder is read into it, and the file is written back before the dialog
                ' closes.
                Case EventTypeKind.Completed
                    Dim device As Midarel.Entity.ServerEntity = CType(e.Device, Midarel.Entity.ServerEntity)
                    Dim settingFileInfo As Object = device.GetParameter("SettingFileInfo")
                    Dim defFolderName As String

                    'パスチェック
                    If settingFileInfo Is Nothing OrElse String.IsNullOrEmpty(settingFileInfo.ToString()) Then
                        'ファイル見つからない
                        Throw New ApplicationException(Me.MessageManager.GetMessage(1909))
                    End If
                    'ダウンロードファイル名の保持
                    DownloadSettingFilePath = CombineWithinFolder( _
                                                DownloadFolderTextBox.Text, settingFileInfo.ToString())

                    'ダウンロードファイルの取得
                    Dim settingManager As New Manager.SettingManager()
                    ' A Nothing result means the file could not be read as settings and is
                    ' reported as message 2.
                    Dim settingEntity As Midarel.Entity.Settings = settingManager.Read(DownloadSettingFilePath)
                    If settingEntity Is Nothing Then
                        Throw New ApplicationException(Me.MessageManager.GetMessage(2))
                    End If
                    '対象設定の確認を行う
                    Dim manager As New Manager.SystemModelDefaultManager()
                    Dim systemModelDefaultEntity As Entity.SystemModelDefault = _
                                                    manager.GetSystemModelDefault(settingEntity.SystemType, _
                                                                        settingEntity.SystemModelNo, False)
                    ' The file must match a known system model default for its system type and
                    ' model number and have the same country type; otherwise message 111 is shown
                    ' and nothing is saved.
                    If systemModelDefaultEntity Is Nothing OrElse _
                       Not systemModelDefaultEntity.CountryType = settingEntity.CountryType Then
                        Throw New ApplicationException(Me.MessageManager.GetMessage(111))
                    End If

                    'デフォルトフォルダ名を保持
                    defFolderName = device.GetParameter("DefFolderName").ToString()

                    Dim def As New Manager.ReadDefFileManager(settingEntity) 'defファイル処理用オブジェクト
                    ' The def folder goes through the same containment check as the settings file
                    ' before it is read into settingEntity.
                    def.ReadDefFileSetting(CombineWithinFolder(DownloadFolderTextBox.Text, defFolderName)) 'defファイル取得

                    'ダウンロードファイルの保存
                    settingManager.Write(DownloadSettingFilePath, settingEntity)
                    ' The property is set only after the write succeeds, so callers see settings
                    ' that were also saved to DownloadSettingFilePath.
                    DownloadSettings = settingEntity

                    ' Setting DialogResult closes the form when it was shown modally and reports
                    ' OK to the caller.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Case EventTypeKind.Error
                    Common.Trace.Write(e.Exception)
                    Me.ShowMessage(1904, Windows.Forms.MessageBoxIcon.Error)
            End Select
        Catch ap As ApplicationException
            ' ApplicationException is caught first so the prepared messages (1909, 2, 111) are
            ' shown through ShowApplicationException, separate from unexpected errors.
            Me.ShowApplicationException(ap)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ダウンロードボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DownloadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DownloadButton.Click
        Try
            ' Execute is inherited from the base window; any exception it raises is shown, not
            ' rethrown.
            Execute()
        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

#End Region

#Region "Method"

    ''' <summary>初期化処理</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' Both buttons start disabled; the handler calls below re-evaluate them from the current
        ' combo and folder values.
        Me.PingButton.Enabled = False '初期状態では、Pingできない
        Me.DownloadButton.Enabled = False '初期状態では、ダウンロードできない

        ' Calls the selection handlers directly before AddHandler wires them, so setting the model
        ' DataSource here does not fire the model handler again on its own.
        Me.TargetSystemComboBox_SelectedIndexChanged(Nothing, Nothing)
        '選択されているシステムのモデル選択処理
        Me.TargetSystemModelComboBox_SelectedIndexChanged(Nothing, Nothing)

        AddHandler TargetSystemComboBox.SelectedIndexChanged, AddressOf Me.TargetSystemComboBox_SelectedIndexChanged
        AddHandler TargetSystemModelComboBox.SelectedIndexChanged, AddressOf Me.TargetSystemModelComboBox_SelectedIndexChanged

        ' In secret mode a debug window is opened next to this form, and the server and web
        ' default addresses stay editable.
        If IsSecretMode Then
            _debug = New DebugWindow()
            _debug.Show()
        End If
    End Sub

    ''' <summary>
    ''' ダウンロードボタンの使用状態を確認します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckDownloadEnabled()
        'ダウンロードパスありの時
        Me.DownloadButton.Enabled = ( _
            TargetSystemComboBox.SelectedIndex <> -1 AndAlso _
            TargetSystemModelComboBox.SelectedIndex <> -1 AndAlso _
            Me.PingButton.Enabled AndAlso _
            System.IO.Directory.Exists(DownloadFolderTextBox.Text))
    End Sub

    ''' <summary>フォルダ内のパスを結合します。</summary>
    ''' <param name="baseFolder">基準フォルダ</param>
    ''' <param name="relativePath">相対パス</param>
    ''' <returns>結合したパス</returns>
    ''' <remarks></remarks>
    Private Function CombineWithinFolder(ByVal baseFolder As String, ByVal relativePath As String) As String
        ' Path.Combine returns relativePath unchanged when it is rooted, so an absolute path from
        ' the device is also checked against the base folder.
        Dim combined As String = System.IO.Path.Combine(baseFolder, relativePath)
        ' An empty base folder is treated as the current directory; trailing separators are
        ' trimmed so that C:\dl\ and C:\dl compare equal.
        Dim basePath As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder)). _
            TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Dim fullPath As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(combined), ".", combined)). _
            TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        ' Accepts the folder itself or anything below it, e.g. base C:\dl with sub\a.ini gives
        ' C:\dl\sub\a.ini and passes, while ..\a.ini gives C:\a.ini and throws 1909; appending the
        ' separator keeps C:\dl2 from matching C:\dl.
        If Not String.Equals(fullPath, basePath, StringComparison.OrdinalIgnoreCase) AndAlso _
           Not fullPath.StartsWith(basePath & System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
            Throw New ApplicationException(Me.MessageManager.GetMessage(1909))
        End If
        Return combined
    End Function

    ''' <summary>モデル名の再設定</summary>
    ''' <remarks></remarks>
    Private Sub ChangeModelName()
        ' Rebuilds the model list without selecting the collection's default model.
        ChangeModelName(False)
    End Sub

    ''' <summary>モデル名の再設定</summary>
    ''' <param name="isSetDefault">デフォルトの設定をするか否か</param>
    ''' <remarks></remarks>
    Private Sub ChangeModelName(ByVal isSetDefault As Boolean)
        'モデル名と番号を変更
        Dim modelNameList As Entity.CorrespondenceModelCollection = GetTargetModelNo()
        ' ToList makes the DataSource a List(Of CorrespondenceModel), which SetModelName casts it
        ' back to.
        TargetSystemModelComboBox.DataSource = modelNameList.ToList()
        TargetSystemModelComboBox.DisplayMember = "ModelName"
        ' The model box is editable only when there is more than one choice.
        TargetSystemModelComboBox.Enabled = (modelNameList.Count > 1)

        If isSetDefault AndAlso TargetSystemModelComboBox.Enabled Then
            ' The default model is applied only when the box is enabled, so with a single model
            ' the binding's own selection is left alone.
            SetModelName(modelNameList.GetDefaultModel())
        End If
    End Sub

    ''' <summary>モデル名変更</summary>
    ''' <param name="systemType">システム種別</param>
    ''' <param name="modelNo">モデル番号</param>
    ''' <remarks></remarks>
    Private Sub SetModelName(ByVal systemType As SystemTypes, ByVal modelNo As Integer)
        ' Looks up the model by system type and number, then selects it through the entity
        ' overload.
        Dim modelNameEntity As Entity.CorrespondenceModel = _
            Parameter.SystemModelNameEntity.GetCorrespondenceModel(systemType, modelNo)
        SetModelName(modelNameEntity)
    End Sub

    ''' <summary>モデル名変更</summary>
    ''' <param name="setModel">モデル名のある列</param>
    ''' <remarks></remarks>
    Private Sub SetModelName(ByVal setModel As Entity.CorrespondenceModel)
        ' Nothing leaves the current selection unchanged.
        If setModel Is Nothing Then
            Return
        End If
        Dim nameList As List(Of Entity.CorrespondenceModel) = _
            DirectCast(TargetSystemModelComboBox.DataSource, List(Of Entity.CorrespondenceModel))
        For index As Integer = 0 To nameList.Count - 1
            Dim nameEntity As Entity.CorrespondenceModel = nameList(index)
            ' Matches on No only and selects the first hit; if no entry matches, the selection is
            ' left unchanged.
            If nameEntity.No = setModel.No Then
                TargetSystemModelComboBox.SelectedIndex = index
                Exit For
            End If
        Next
    End Sub

    ''' <summary>対象番号の取得</summary>
    ''' <returns>モデル名のある列</returns>
    ''' <remarks></remarks>
    Private Function GetTargetModelNo() As Entity.CorrespondenceModelCollection
        ' Casts the selected system value to SystemTypes, so this needs a system to be selected;
        ' TargetSystemComboBox_SelectedIndexChanged checks for an Integer before reaching here.
        Dim systemType1 As SystemTypes = CType(TargetSystemComboBox.SelectedValue, SystemTypes)
        Dim nameList As Entity.CorrespondenceModelCollection = _
            Parameter.SystemModelNameEntity.GetCorrespondenceModelCollection(systemType1)
        ' removeList collects the models that are kept: camera settings targeting DgbInner and
        ' server settings targeting TZ4CAM or TZ3CAM are skipped by Continue For before Add.
        Dim removeList As New Entity.CorrespondenceModelCollection()
        For Each model As Entity.CorrespondenceModel In nameList
            Select Case model.SystemType
                Case SystemTypes.CameraSetting
                    If model.TargetServerType = Midarel.ServerTypes.DgbInner Then
                        Continue For
                    End If
                Case SystemTypes.BasicSettingServer
                    Select Case model.TargetServerType
                        Case Midarel.ServerTypes.TZ4CAM, Midarel.ServerTypes.TZ3CAM
                            Continue For
                    End Select
            End Select
            ' Every model not skipped above, including all other system types, is added in its
            ' original order.
            removeList.Add(model)
        Next

        Return removeList
    End Function
#End Region

End Class
