' Lets the user choose a settings data file, a target system and model, and a folder of upload
' files, then checks that every file the matching uploader process requires is present before
' uploading. The data file drives most of the form: its settings choose the system, the model, the
' folder recorded in its file history and the network addresses shown. The same file is read again
' whenever processes or orders are resolved. The chosen model picks an uploader process whose file
' orders fill the list sheet and set _allExists. Uploading is enabled only when _allExists holds,
' the folder exists, a system is selected and the IP address parses. Two background workers run a
' four-request ping and scroll the status label, and _isInitialize keeps the combo handlers idle
' until Initialize has finished.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Net.NetworkInformation
Imports PSC.Framework.Util
Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.SFC.Manager
Imports Midarel.Manager
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.File
Imports GrapeCity.Win.ElTabelleSheet

''' <summary>
''' Initialize reads SelectedSystem, SelectedModelNo, SelectedFile and IsSecretMode, so these
''' properties must be set before it runs.
''' </summary>
Public Class UploadWindow

    'ファイルチェックフラグ
    Private _allExists As Boolean = False
    '表示前件数（スクロール制御用）
    Private _beforeCount As Integer
    '表示前設定ファイル概要（スクロール制御用）
    Private _beforeOutline As String

    '初期化中
    Private _isInitialize As Boolean = True

    'デバック用表示
    Private _debug As DebugWindow

    'スクロール制御用
    Private _messageScroll As Boolean = False

    'アップロード対象一覧
    Private _addFileList As New List(Of FileInfo)


#Region "コンストラクタ"

    ''' <summary>
    ''' Only the designer controls are built here; their contents are filled in by Initialize.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

#Region "プロパティ"
    'モデル
    Public Property SelectedSystem As SystemTypes = SystemTypes.Undefined

    'サーバー
    Public Property SelectedServer As ServerTypes = ServerTypes.Common
    ''' <summary>
    ''' Read only by Initialize, which selects the model whose No matches it; when no model is found
    ''' the combo keeps its current selection.
    ''' </summary>
    Public Property SelectedModelNo As Integer = 0
    ''' <summary>
    ''' Initialize copies this into DataFileTextBox, and the browse dialog updates it; typing a path
    ''' into the box does not.
    ''' </summary>
    Public Property SelectedFile As String = String.Empty
    ''' <summary>
    ''' Secret mode opens a debug window and shows the add-file button. It also unlocks the IP box
    ''' for the Wifi system types and lets detail-setting models use the adjustment process.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property IsSecretMode As Boolean = False

    ''' <summary>
    ''' Rows for files the user adds are painted with this colour, both when they are first appended
    ''' and when the sheet is rebuilt.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property AddFileColor As Color
        Get
            Return Color.Yellow
        End Get
    End Property

#End Region

#Region "イベント"

    ''' <summary>
    ''' フォーム閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CompliantUploadWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            ' Clearing the flag ends the scroll worker's loop, which tests it after each report.
            _messageScroll = False

            ' The debug window exists only in secret mode and may already be disposed.
            If Not (_debug Is Nothing) AndAlso Not (_debug.IsDisposed) Then
                _debug.Dispose()
            End If

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' データファイルが変わった時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataFileTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataFileTextBox.TextChanged

        Try
            ' The handler runs on every keystroke as well as after dialog picks, so it does
            ' nothing until the text names an existing file.
            If String.IsNullOrEmpty(DataFileTextBox.Text) OrElse _
                Not (IO.File.Exists(DataFileTextBox.Text)) Then
                Exit Sub
            End If

            ' GetSettings reads the file afresh; when it returns Nothing the change is ignored
            ' without a message.
            Dim settingData As Settings = GetSettings()
            If settingData Is Nothing Then
                Exit Sub
            End If

            Dim modelManager As New SystemModelDefaultManager
            Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(settingData.SystemType, settingData.SystemModelNo, False)
            ' The file must match a model default of the same country type. Otherwise message 111
            ' reaches the ApplicationException handler and the form is left as it was.
            If modelDefault Is Nothing OrElse modelDefault.CountryType <> settingData.CountryType Then
                Throw New ApplicationException(Me.MessageManager.GetMessage(111))
            End If

            ' A model number of 0 in the file is replaced by the model default's DefaultModelNo
            ' option before the model is selected.
            If settingData.SystemModelNo = 0 Then
                settingData.SystemModelNo = Convert.ToInt32(modelDefault.Options.GetKeyValueEntity("DefaultModelNo").Value)
            End If

            'システム
            TargetSystemComboBox.SelectedValue = Convert.ToInt32(settingData.SystemType)

            '名称
            ChangeModelName()
            ' ChangeModelName must bind the list first, because SetModelName searches the combo's
            ' DataSource. The file's model number then overrides any default selected above.
            SetModelName(settingData.SystemType, settingData.SystemModelNo)

            'ファイルフォルダー
            Dim history As HistoryEntity = Parameter.ProjectEntity.HistoryCollection.GetFileHistory(DataFileTextBox.Text)
            ' The first output path recorded for this data file becomes the folder. Setting it
            ' raises FileFolderTextBox_TextChanged, which rebuilds the file list.
            If Not (history Is Nothing) AndAlso history.OutputPath.Count <> 0 Then
                FileFolderTextBox.Text = history.OutputPath(0)
            End If

            'アドレス設定
            SetAddress()

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            ' Runs even after an error, so the upload button follows the current state.
            ChangeUploadEnabled()
        End Try

    End Sub


    ''' <summary>
    ''' データを参照ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataFileBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataFileBrowseButton.Click

        Try
            Dim filter As String = String.Empty

            ' With no system selected, the generic filter in message 6 is used. Otherwise message
            ' 5 receives only the model's data file extension; for example, ext becomes *.ext.
            If Not (TypeOf TargetSystemComboBox.SelectedValue Is Int32) Then
                filter = Me.MessageManager.GetMessage(6)
            Else
                Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
                Dim modelManager As New SystemModelDefaultManager
                Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)
                Dim filters As New List(Of String)
                filters.Add(String.Format("*.{0}", modelDefault.FileExtension))
                filter = String.Format(Me.MessageManager.GetMessage(5), String.Join(";", filters.ToArray))
            End If

            Using dialog As New OpenFileDialog
                dialog.Filter = filter
                dialog.FileName = DataFileTextBox.Text

                If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' This raises DataFileTextBox_TextChanged, which loads the file's settings
                    ' into the form.
                    DataFileTextBox.Text = dialog.FileName
                    SelectedFile = DataFileTextBox.Text
                End If
            End Using

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' ファイルフォルダーが変わった時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileFolderTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileFolderTextBox.TextChanged

        Try
            'ファイル一覧
            SetFileList()

        Catch ex As Exception
            ShowException(ex)
        Finally
            ChangeUploadEnabled()
        End Try

    End Sub

    ''' <summary>
    ''' ファイルフォルダーを参照ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileFolderButton.Click

        Try
            Using dialog As New FolderBrowserDialog
                dialog.Description = Me.MessageManager.GetMessage(903)
                dialog.SelectedPath = FileFolderTextBox.Text
                ' Starts from the current folder text, and the dialog offers no button for
                ' creating a new folder.
                dialog.ShowNewFolderButton = False
                If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Raises FileFolderTextBox_TextChanged, which rebuilds the list.
                    FileFolderTextBox.Text = dialog.SelectedPath
                End If
            End Using

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' システムが変わった時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TargetSystemComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetSystemComboBox.SelectedValueChanged

        Try
            ' Ignored during Initialize, which sets the combo itself, and whenever no Int32 value
            ' is selected, as at index -1.
            If Not (TypeOf TargetSystemComboBox.SelectedValue Is Int32) OrElse _
                _isInitialize Then
                Exit Sub
            End If

            ' ChangeModelName and ChangeSystemType both read SelectedSystem, so it must be updated
            ' before they run.
            SelectedSystem = CType(TargetSystemComboBox.SelectedValue, Midarel.SystemTypes)

            ' True selects the collection's default model when more than one model exists. That
            ' selection raises the model handler, which lists the files again.
            ChangeModelName(True)

        Catch ex As Exception
            ShowException(ex)
        Finally
            ChangeUploadEnabled()
        End Try

    End Sub

    Private Sub TargetSystemModelComboBox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetSystemModelComboBox.SelectedValueChanged
        Try
            ' Skipped while the combo holds no CorrespondenceModel and during Initialize.
            If Not (TypeOf TargetSystemModelComboBox.SelectedValue Is CorrespondenceModel) OrElse _
                _isInitialize Then
                Exit Sub
            End If

            Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)

            ' SelectedServer must be set before ChangeSystemType, which takes the IP box's state
            ' and default address from it.
            SelectedServer = model.TargetServerType

            ' ChangeSystemType also empties _addFileList, so added files are dropped on a model
            ' change and SetFileList then lists only the process's files.
            ChangeSystemType()
            SetFileList()

            '上書き保存checkBox
            FileSaveCheckBox.Checked = False

        Catch ex As Exception
            ShowException(ex)
        Finally
            ChangeUploadEnabled()
        End Try
    End Sub

    ''' <summary>
    ''' 上書き保存チェック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileSaveCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileSaveCheckBox.CheckedChanged, FileSaveCheckBox.EnabledChanged
        Try
            ' This handler also receives EnabledChanged, so disabling the checkbox has the same
            ' effect as unchecking it.
            ChangeFileSaveChecked()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 設定ファイル概要
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileOutlineTextBox_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOutlineTextBox.EnabledChanged
        Try
            Dim senderTextBox As BasicTextBox = CType(sender, BasicTextBox)
            Dim newBackColor As Color
            ' The outline box is enabled only when overwriting may be chosen, and its back colour
            ' shows that state.
            If senderTextBox.Enabled Then
                newBackColor = SystemColors.Window
            Else
                newBackColor = senderTextBox.DisabledBackColor
            End If
            senderTextBox.BackColor = newBackColor
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' IPアドレス確定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IpAddressNetworkBox_FieldChanged(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs) Handles IpAddressNetworkBox.FieldChanged
        ' Every field edit is validated at once instead of waiting for focus to leave the box.
        IpAddressNetworkBox_Validated(sender, e)
    End Sub


    Private Sub IpAddressNetworkBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IpAddressNetworkBox.KeyDown
        'Enter
        If e.KeyCode = Keys.Enter AndAlso PingButton.Enabled Then
            ' Enter pings only while the address is valid, because PingButton.Enabled tracks that.
            PingButton.PerformClick()
        End If
    End Sub

    Private Sub IpAddressNetworkBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IpAddressNetworkBox.Validated
        Try
            Try
                Dim parsedAddress As System.Net.IPAddress = Nothing
                ' The ping button also serves as the validity flag. ChangeUploadEnabled requires
                ' it, so an address that IPAddress.TryParse rejects also blocks uploading.
                PingButton.Enabled = System.Net.IPAddress.TryParse(IpAddressNetworkBox.Text, parsedAddress)
            Catch ex As Exception
                ShowException(ex)
            End Try
        Finally
            ChangeUploadEnabled()
        End Try
    End Sub

    ''' <summary>
    ''' Pingボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PingButton.Click
        Try
            ' The whole form is disabled while the worker runs, which prevents a second start.
            ' RunWorkerCompleted enables it again.
            Me.Enabled = False
            Me.PingBackgroundWorker.RunWorkerAsync(IpAddressNetworkBox.Text)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ping
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PingBackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles PingBackgroundWorker.DoWork

        ' Runs on a worker thread; the report text goes back through e.Result rather than through
        ' any control.
        Dim address As String = e.Argument.ToString()
        Dim builder As New StringBuilder

        builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1401), address))
        Dim socketPing As New PSC.Framework.Net.Sockets.Ping
        ' Four echo requests are sent, each with a new Ping instance, and there is a 500 ms pause
        ' only after a successful reply.
        Dim totalCount As Integer = 4
        Dim sucessCount As Integer = 0

        For index As Integer = 1 To totalCount

            Dim replay As PingReply
            Using pingSender As New System.Net.NetworkInformation.Ping
                replay = pingSender.Send(address)
            End Using
            If replay.Status = IPStatus.Success Then
                ' For a reply, message 1402 receives the replying address, the round-trip time and
                ' the TTL.
                builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1402), replay.Address, replay.RoundtripTime, replay.Options.Ttl))
                sucessCount += 1
                Threading.Thread.Sleep(500)
            Else
                ' A failure prints the status name split into words, so TimedOut becomes "Timed
                ' Out.". A status value outside the enum prints as Unknown.
                Dim errorMessage As String = If(System.Enum.IsDefined(GetType(IPStatus), replay.Status), replay.Status.ToString, IPStatus.Unknown.ToString)
                If Not (String.IsNullOrEmpty(errorMessage)) Then
                    Dim length As Integer = errorMessage.Length - 1
                    For messageIndex As Integer = 1 To length
                        ' Scanning starts at index 1, so the first capital gets no space. An
                        ' insert moves the capital one place right, and the extra increment plus
                        ' Next step past it. For TimedOut, the space goes in at 5 and the scan
                        ' resumes at 7.
                        If Char.IsUpper(errorMessage(messageIndex)) Then
                            errorMessage = errorMessage.Insert(messageIndex, " ")
                            messageIndex += 1
                            length += 1
                        End If
                    Next
                    errorMessage &= "."
                    builder.AppendLine(errorMessage)
                End If
            End If
        Next

        builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1403), address))
        ' Message 1404 receives the sent, received and lost counts and the loss as a fraction; 4
        ' sent and 3 received give 1 lost and 0.25.
        builder.AppendLine(String.Format(Me.MessageManager.GetMessage(1404), totalCount, sucessCount, totalCount - sucessCount, CType(totalCount - sucessCount, Double) / totalCount))

        ' The StringBuilder itself is the result; RunWorkerCompleted shows its text.
        e.Result = builder

    End Sub

    Private Sub PingBackgroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles PingBackgroundWorker.ProgressChanged
        Try

        Catch ex As System.Exception
            Trace.TraceError(ex.ToString)
        End Try
    End Sub

    Private Sub PingBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles PingBackgroundWorker.RunWorkerCompleted
        Try
            'エラー発生時
            If Not (e.Error Is Nothing) Then
                ShowException(e.Error)
            ElseIf Not (e.Cancelled) Then
                MessageBox.Show(Me, e.Result.ToString, "ping")
            End If
        Catch ex As Exception
            ShowException(ex)
        Finally
            ' Enables the form again in every case, undoing PingButton_Click.
            Me.Enabled = True
        End Try
    End Sub

#Region "表示ラベルスクロール用"
    Private Sub MessageBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles MessageBackgroundWorker.DoWork
        ' Do...Loop While runs at least once. It then reports progress 0 about every 15 ms until
        ' unchecking, disabling the checkbox or closing the form clears _messageScroll.
        Do
            MessageBackgroundWorker.ReportProgress(0)
            System.Threading.Thread.Sleep(15) '必要に応じて変更（スクロールスピード調整）
        Loop While _messageScroll
    End Sub

    Private Sub MessageBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles MessageBackgroundWorker.ProgressChanged
        Try
            '0の時以外処理なし
            If Not (e.ProgressPercentage = 0) Then
                Exit Sub
            End If

            ' Once the label's right edge passes the form's left edge, it restarts at the form's
            ' right edge. With Width 120, Left -120 gives 0, so Left becomes Me.Width and then one
            ' less.
            If (StatusMessageLabel.Left + StatusMessageLabel.Width <= 0) Then
                StatusMessageLabel.Left = Me.Width
            End If

            ' One pixel per report; with the 15 ms sleep this is at most about 66 pixels a second.
            StatusMessageLabel.Left -= 1


        Catch ex As System.Exception
            Trace.TraceError(ex.ToString)
        End Try
    End Sub

    Private Sub MessageBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles MessageBackgroundWorker.RunWorkerCompleted
        Try
            If Not (e.Error Is Nothing) Then
                ShowException(e.Error)
            End If
            ' When scrolling ends, the label returns to its resting position.
            StatusMessageLabel.Left = 0
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' アップロードボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UploadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadButton.Click
        Try
            ' Check lists the files again and throws when a required file is missing, so Execute
            ' runs only with every required file found.
            Check()
            Execute()
        Catch ex As InadequateInputException
            ' Before the message appears, the sheet's active cell moves to the column and row
            ' carried by the exception.
            ex.Sheets.ActivePosition = New Position(ex.Column, ex.Row)
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#Region "ファイル追加"

    Private Sub FileAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileAddButton.Click
        Try
            Using openDialog As New OpenFileDialog
                ' The add button is enabled only when ChangeSystemType found a CorrespondenceModel
                ' in the combo.
                Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
                Dim modelManager As New SystemModelDefaultManager
                Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)

                ' Message 1408 builds the filter from the model default's additional upload
                ' extensions, and several files can be chosen at once.
                openDialog.Filter = Me.MessageManager.GetMessage(1408, modelDefault.AdditionalUploadFileExtensions)
                openDialog.Multiselect = True
                If openDialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

                ' A file is rejected when its name matches no file order of the uploader's AddOn
                ' process.
                Dim invalidFiles() As String = GetInvalidFileAsAdditional(openDialog.FileNames)

                ' One rejected file cancels the whole selection. Message 1410 lists the rejected
                ' names, one per line, and nothing is added.
                If invalidFiles.Length > 0 Then
                    Dim invalidFileNames() As String = Array.ConvertAll(Of String, String)(invalidFiles, New Converter(Of String, String)(AddressOf Path.GetFileName))
                    Dim invalidFileName As String = String.Join(vbCrLf, invalidFileNames)
                    Dim message As String = Me.MessageManager.GetMessage(1410, invalidFileName)
                    MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ' AddFileList still skips any path that is already in the added list.
                Me.AddFileList(openDialog.FileNames)
            End Using
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
#End Region

#Region "状態遷移"
    ''' <summary>
    ''' Handles uploader status events. After a failed download, upload or remove, it restores or
    ''' discards the .$$$ copy of the DefNo file in the upload folder.
    ''' </summary>
    Private Sub StatusChanged(ByVal sender As Object, ByVal e As PSC.Framework.Net.Scripts.StatusChangedEventArgs)
        Try
            Select Case e.EventType
                Case EventTypes.ErrorFileDownload, EventTypes.ErrorFileUpload, EventTypes.ErrorFileRemove

                    ' Both paths are built inside the folder currently shown in the form.
                    Dim folderPath As String = FileFolderTextBox.Text
                    Dim defNo As String = PSC.Framework.Util.AppUtils.GetAppSetting("DefNo")
                    Dim targetFilePath As String = Path.Combine(folderPath, defNo)
                    ' The temporary name replaces the extension with .$$$; for example, x.dat
                    ' becomes x.$$$ in the same folder.
                    Dim tempFilePath As String = Path.Combine(folderPath, defNo.Replace(Path.GetExtension(defNo), ".$$$"))

                    ' Without a temporary file there is nothing to restore or delete.
                    If Not (IO.File.Exists(tempFilePath)) Then
                        Exit Select
                    End If

                    ' Only a failed remove copies the temporary file back over the target,
                    ' overwriting it. All three error events then delete the temporary file.
                    If e.EventType = EventTypes.ErrorFileRemove Then
                        IO.File.Copy(tempFilePath, targetFilePath, True)
                    End If
                    IO.File.Delete(tempFilePath)
            End Select

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
#End Region

#End Region

#Region "初期化"
    ''' <summary>
    ''' Order matters here. The system must be selected before the models are bound, and the model
    ''' combo must hold a model before ChangeSystemType and SetFileList read it. _isInitialize is
    ''' cleared last, so the combo handlers ignore every change made here.
    ''' </summary>
    Protected Overrides Sub Initialize()

        MyBase.Initialize()

        'システム
        TargetSystemComboBox.SelectedIndex = -1
        ' Items that are not ResourceItems with an Int32 value are skipped. If none equals
        ' SelectedSystem, the index stays -1 and uploading stays disabled.
        For index = 0 To TargetSystemComboBox.Items.Count - 1
            If Not (TypeOf TargetSystemComboBox.Items(index) Is PSC.Framework.Globalization.Localizer.ResourceItem) Then
                Continue For
            End If

            Dim resource As PSC.Framework.Globalization.Localizer.ResourceItem = CType(TargetSystemComboBox.Items(index), PSC.Framework.Globalization.Localizer.ResourceItem)
            If Not (TypeOf (resource.Value) Is Int32) Then
                Continue For
            End If

            If CType(resource.Value, Midarel.SystemTypes) = Me.SelectedSystem Then
                TargetSystemComboBox.SelectedIndex = index
            End If
        Next

        '名称
        ChangeModelName()
        SetModelName(SelectedSystem, SelectedModelNo)

        '選択されたシステム
        ChangeSystemType()

        'ファイル一覧
        SetFileList()

        ' Setting the text raises DataFileTextBox_TextChanged, which loads the file's settings.
        ' The system combo handler stays idle because _isInitialize is still True.
        DataFileTextBox.Text = Me.SelectedFile
        'アドレス設定
        IpAddressNetworkBox_Validated(Me, EventArgs.Empty)

        ' Places the caret at the start with nothing selected.
        DataFileTextBox.Select(0, 0)

        ' The debug window opened in secret mode is disposed again in FormClosed.
        If Me.IsSecretMode Then
            _debug = New DebugWindow
            _debug.Show()
        End If

        If Me.IsSecretMode Then
            FileAddButton.Visible = True
        End If
        _isInitialize = False
    End Sub

#End Region

#Region "関数"

#Region "チェック処理"
    ''' <summary>
    ''' チェック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Check()

        ''ファイル存在チェック
        SetFileList()
        ' _allExists was just refreshed by SetFileList, so the check reflects the folder as it is
        ' now.
        If Not (_allExists) Then
            Throw New InadequateInputException(Me.MessageManager.GetMessage(1405), Me.FileListSheet, 3, 0)

        End If

    End Sub


#End Region

    ''' <summary>
    ''' アップロードボタン使用可能判定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeUploadEnabled()

        ' Four conditions must all hold: the folder exists, a system is selected, the IP address
        ' parses (tracked by PingButton.Enabled) and every required file was found.
        UploadButton.Enabled = (Directory.Exists(FileFolderTextBox.Text) AndAlso _
                               (TargetSystemComboBox.SelectedIndex <> -1) AndAlso _
                               (PingButton.Enabled) AndAlso _
                               _allExists)

    End Sub


    ''' <summary>
    ''' チェック変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeFileSaveChecked()
        ' The warning in message 1407 is appended and scrolled only while overwriting is both
        ' checked and allowed. Otherwise the label is reset to message 1406 and the scroll loop
        ' ends.
        If FileSaveCheckBox.Checked AndAlso _
                                FileSaveCheckBox.Enabled Then
            StatusMessageLabel.Text &= Me.MessageManager.GetMessage(1407)
            'ラベルスクロール開始
            _messageScroll = True
            ' The worker ends by itself once _messageScroll turns False.
            MessageBackgroundWorker.RunWorkerAsync()

        Else
            'ラベルスクロール停止
            _messageScroll = False
            StatusMessageLabel.Text = Me.MessageManager.GetMessage(1406)

        End If

    End Sub

#Region "システム変更"
    ''' <summary>
    ''' 選択されたシステム
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeSystemType()

        ' The system type sets whether the IP box can be edited and which default address it
        ' shows. SetAddress replaces the address when a data file is loaded.
        Select Case SelectedSystem

            Case SystemTypes.WifiServer
                ' For WifiServer, the box is editable in secret mode or when the target server is
                ' Wifi.
                IpAddressNetworkBox.Enabled = ((IsSecretMode) OrElse (SelectedServer = ServerTypes.Wifi))
                StatusMessageLabel.Visible = False

                'サーバーの時は書込みサーバー側のがディフォルト
                Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
                Dim modelManager As New SystemModelDefaultManager
                Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)
                ' The Wifi server uses DefaultAddress(1); every other server type uses
                ' DefaultAddress(0).
                IpAddressNetworkBox.Text = If(SelectedServer = ServerTypes.Wifi, modelDefault.DefaultAddress(1), modelDefault.DefaultAddress(0))

            Case SystemTypes.WifiCamera, SystemTypes.WifiPcServer

                ' Camera and PC server systems lock the address except in secret mode and always
                ' start from DefaultAddress(0).
                IpAddressNetworkBox.Enabled = IsSecretMode
                StatusMessageLabel.Visible = False

                'サーバーの時は書込みサーバー側のがディフォルト
                Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
                Dim modelManager As New SystemModelDefaultManager
                Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)
                IpAddressNetworkBox.Text = modelDefault.DefaultAddress(0)

            Case Else
                ' All other systems keep the address editable and show the status label.
                IpAddressNetworkBox.Enabled = True
                StatusMessageLabel.Visible = True
        End Select

        'アドオン追加アップロード、上書き保存
        If Not (TypeOf Me.TargetSystemModelComboBox.SelectedValue Is CorrespondenceModel) Then
            'ヌル条件。どちらも使用させない
            Me.FileAddButton.Enabled = False
            Me.FileSaveCheckBox.Enabled = False

        Else

            Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
            Dim modelManager As New SystemModelDefaultManager
            Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)

            ' The model default decides whether files may be added and whether overwriting may be
            ' chosen. Changing the checkbox's Enabled raises its handler, which updates the label.
            Me.FileAddButton.Enabled = modelDefault.IsUploadableAdditionalFile(Me.IsSecretMode)
            Me.FileSaveCheckBox.Enabled = modelDefault.AllowSelectingOverwrite
        End If

        'チェック。アドオンで追加されたファイル追加
        _addFileList.Clear()

        '上書き保存させる場合
        If Me.FileSaveCheckBox.Enabled Then
            ' The outline box follows the overwrite checkbox's availability, and disabling it also
            ' clears any text typed earlier.
            FileOutlineTextBox.Enabled = True

        Else
            FileOutlineTextBox.Enabled = False
            FileOutlineTextBox.Clear()
        End If

    End Sub
#End Region

#Region "実行"
    ''' <summary>
    ''' Reads the uploader definition file, named by the Uploader app setting under the application
    ''' path, on every call. It then picks the entry for the system, server and update, or returns
    ''' Nothing when the file yields no collection.
    ''' </summary>
    Private Shared Function GetUploader(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal update As Integer) As UploaderEntity

        Dim uploaderPath As String = IO.Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Uploader"))
        Dim reader As New UploaderManager
        Dim uploaders As UploaderCollection = reader.Read(uploaderPath)

        If uploaders Is Nothing Then
            Return Nothing
        End If

        Return uploaders.GetUploader(systemType, serverType, update)
    End Function

    ''' <summary>
    ''' プロセス
    ''' </summary>
    ''' <param name="uploader"></param>
    ''' <param name="processType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetProcess(ByVal uploader As UploaderEntity, ByVal processType As ProcessTypes) As ProcessEntity

        ' Returns the first process of the requested type, or Nothing when the uploader has none.
        For Each candidate As ProcessEntity In uploader.Process
            If (candidate.ProcessType = processType) Then
                Return candidate
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Starts from the normal Upload process and swaps in a special one when the model and the data
    ''' file's settings call for it. A special process the uploader lacks leaves Upload in place.
    ''' </summary>
    Private Function GetMatchProcess(ByVal model As CorrespondenceModel) As ProcessEntity

        Dim uploader As UploaderEntity = GetUploader(model.SystemType, model.TargetServerType, model.Update)

        If uploader Is Nothing Then
            Return Nothing
        End If

        Dim result As ProcessEntity = GetProcess(uploader, ProcessTypes.Upload)      '通常
        Dim settingData As Settings = GetSettings()

        ' Select Case True runs only the first case that is True. A detail-setting model therefore
        ' never reaches the ESMA or additional-file cases, and without secret mode or Expert
        ' settings it keeps Upload.
        Select Case True
            Case (model.DefaultSetting.DetailSettingMode = True)
                If IsSecretMode Then
                    Dim matchProcess As ProcessEntity = GetProcess(uploader, ProcessTypes.UploadAdjustment)
                    result = If(matchProcess Is Nothing, result, matchProcess)

                ElseIf (Not (settingData Is Nothing)) AndAlso (settingData.SystemSetting.DetailSettingMode = SettingModeType.Expert) Then
                    Dim matchProcess As ProcessEntity = GetProcess(uploader, ProcessTypes.UploadAdjustment)
                    result = If(matchProcess Is Nothing, result, matchProcess)
                End If


            ' ESMA models switch to UploadAdditional only when the settings mark ESMA as allowed.
            Case (model.DefaultSetting.AllowMiddleEastESMA = True)
                If (Not (settingData Is Nothing)) AndAlso (settingData.SystemSetting.AllowedMiddleEastESMA = Permissions.Allow) Then
                    Dim matchProcess As ProcessEntity = GetProcess(uploader, ProcessTypes.UploadAdditional)
                    result = If(matchProcess Is Nothing, result, matchProcess)
                End If
            ' IsUploadListAdditionalFile is evaluated only when neither earlier case applied.
            Case IsUploadListAdditionalFile(settingData, model)

                Dim matchProcess As ProcessEntity = GetProcess(uploader, ProcessTypes.UploadAdditional)
                result = If(matchProcess Is Nothing, result, matchProcess)

        End Select

        Return result
    End Function

    ''' <summary>
    ''' Tests the model's UploadableAdditionalFile rule, a comma-separated group, property and
    ''' value, against the data file's settings.
    ''' </summary>
    Public Function IsUploadListAdditionalFile(ByVal settings As Settings, ByVal model As CorrespondenceModel) As Boolean

        If settings Is Nothing Then
            Return False
        End If

        ' For example, System,Flag,True splits into three parts. A rule with fewer than three
        ' parts, including an empty one, gives False.
        Dim values() As String = model.DefaultSetting.UploadableAdditionalFile.Split(","c)

        If values.Length < 3 Then
            Return False
        End If

        Dim groupName As String = values(0)
        Dim propertyName As String = values(1)
        Dim value As String = values(2)
        Dim targetValue As Object

        Select Case True
            Case groupName.Equals("System", StringComparison.OrdinalIgnoreCase)
                targetValue = settings.SystemSetting
        End Select

        ' The named property is read by reflection from settings.SystemSetting and compared as
        ' text, ignoring case, so a Boolean True matches the value True or true.
        Dim testValue As String = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(propertyName, settings.SystemSetting).ToString

        Return String.Equals(value, testValue, StringComparison.OrdinalIgnoreCase)
    End Function


#End Region

#Region "アドレス設定"

    ''' <summary>
    ''' アドレス設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetAddress()

        ' With no readable data file, all three address boxes are emptied.
        If String.IsNullOrEmpty(DataFileTextBox.Text) OrElse _
                    Not (IO.File.Exists(DataFileTextBox.Text)) Then
            'データファイルでチェックしているから
            IpAddressNetworkBox.Text = String.Empty
            SubnetNetworkBox.Text = String.Empty
            GatewayNetworkBox.Text = String.Empty

        Else
            Dim settingData As Settings = GetSettings()

            ' Each system type takes its addresses from its own settings block; any type not
            ' listed leaves the boxes unchanged.
            Select Case settingData.SystemType
                Case SystemTypes.WifiController, SystemTypes.WifiHost
                    IpAddressNetworkBox.Text = settingData.ControllerSetting.IPAddress
                    SubnetNetworkBox.Text = settingData.ControllerSetting.SubnetMask
                    GatewayNetworkBox.Text = settingData.ControllerSetting.DefaultGateway

                Case SystemTypes.DynamicMapCreate, SystemTypes.DynamicMapCreateCompact, SystemTypes.DynamicMapServer, SystemTypes.DynamicMapServerCompact
                    IpAddressNetworkBox.Text = settingData.CompliantSetting.IPAddress
                    SubnetNetworkBox.Text = settingData.CompliantSetting.SubnetMask
                    GatewayNetworkBox.Text = settingData.CompliantSetting.DefaultGateway

                Case SystemTypes.WifiServer

                    ' An address that is empty once its dots are removed, such as "...", is filled
                    ' from the model default's DefaultAddress(0). Only the settings object read
                    ' here is changed.
                    If String.IsNullOrEmpty(settingData.ServerSettings(0).IPAddress.Replace(".", String.Empty)) Then
                        Dim modelManager As New SystemModelDefaultManager
                        Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(settingData.SystemType, settingData.SystemModelNo, True)
                        settingData.ServerSettings(0).IPAddress = modelDefault.DefaultAddress(0)
                    End If

                    ' The IP comes from the second server entry when the target server is Wifi,
                    ' but the subnet and gateway always come from the first entry.
                    IpAddressNetworkBox.Text = If(SelectedServer = ServerTypes.Wifi, settingData.ServerSettings(1).IPAddress, settingData.ServerSettings(0).IPAddress)
                    SubnetNetworkBox.Text = settingData.ServerSettings(0).SubnetMask
                    GatewayNetworkBox.Text = settingData.ServerSettings(0).DefaultGateway

                Case SystemTypes.WifiCamera, SystemTypes.WifiPcServer

                    If String.IsNullOrEmpty(settingData.ServerSettings(0).IPAddress.Replace(".", String.Empty)) Then
                        Dim modelManager As New SystemModelDefaultManager
                        Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(settingData.SystemType, settingData.SystemModelNo, True)
                        settingData.ServerSettings(0).IPAddress = modelDefault.DefaultAddress(0)
                    End If

                    IpAddressNetworkBox.Text = settingData.ServerSettings(0).IPAddress
                    SubnetNetworkBox.Text = settingData.ServerSettings(0).SubnetMask
                    GatewayNetworkBox.Text = settingData.ServerSettings(0).DefaultGateway

                ' SiS shows the first server entry as it is, without a default fallback.
                Case SystemTypes.SiS
                    IpAddressNetworkBox.Text = settingData.ServerSettings(0).IPAddress
                    SubnetNetworkBox.Text = settingData.ServerSettings(0).SubnetMask
                    GatewayNetworkBox.Text = settingData.ServerSettings(0).DefaultGateway
            End Select
        End If


    End Sub
#End Region

#Region "ファイル一覧"

    ''' <summary>
    ''' ファイル一覧
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFileList()

        ' Rebuilds the whole sheet from the matched process's file orders and the added files. It
        ' also sets _allExists, which Check and ChangeUploadEnabled read.
        Try
            ' Does nothing when no model is selected or while the sheet's Redraw is False.
            If Not (TypeOf Me.TargetSystemModelComboBox.SelectedValue Is CorrespondenceModel) OrElse _
                            Not (Me.FileListSheet.Redraw) Then
                Exit Sub
            End If

            FileListSheet.BeginOperation()
            ' All rows are dropped first, and every later row is appended at index MaxRows.
            Me.FileListSheet.MaxRows = 0

            Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
            Dim matchProcess As ProcessEntity = GetMatchProcess(model)

            ' With no uploader or process, the sheet stays empty.
            If matchProcess Is Nothing Then
                Exit Sub
            End If

            ' Assumed True until a required order finds no file.
            _allExists = True

            ' For WifiServer each order name is a search pattern, and every matching file gets its
            ' own row. A missing order tagged EXISTONLY is skipped and leaves _allExists alone.
            ' Any other missing order adds a No row and clears it.
            If (model.SystemType = SystemTypes.WifiServer) Then

                For Each order As OrderEntity In GetMatchOrders(matchProcess)

                    If order.ObjectType <> ObjectTypes.File Then
                        Continue For
                    End If
                    Dim files As New List(Of String)

                    If Not (String.IsNullOrEmpty(FileFolderTextBox.Text)) Then
                        ' Order names are search patterns for Directory.GetFiles, so one order can
                        ' match several files; an empty folder text searches nothing.
                        files.AddRange(Directory.GetFiles(FileFolderTextBox.Text, order.Name))
                    End If

                    'EXISTONLYチェックは絶対必要
                    If (files.Count > 0) Then
                        For Each foundFile As String In files
                            Dim index As Integer = Me.FileListSheet.MaxRows
                            Me.FileListSheet.MaxRows += 1

                            ' GetFiles returns paths that already include the folder, and
                            ' Path.Combine returns such a path unchanged when the folder is
                            ' rooted.
                            Dim info As New FileInfo(Path.Combine(FileFolderTextBox.Text, foundFile))

                            FileListSheet.SetValue(FileListSheetColumns.FileName, index, IO.Path.GetFileNameWithoutExtension(foundFile))
                            FileListSheet.SetValue(FileListSheetColumns.Size, index, info.Length)
                            FileListSheet.SetValue(FileListSheetColumns.Updated, index, info.LastWriteTime.ToString)
                            FileListSheet.SetValue(FileListSheetColumns.Exists, index, FileListSheetExistsTypes.Yes)
                        Next

                        Continue For
                    End If

                    'EXISTONLY
                    If (order.SubValue.Exists(Function(x) x.Equals("EXISTONLY", StringComparison.OrdinalIgnoreCase))) Then
                        Continue For
                    End If

                    Dim number As Integer = Me.FileListSheet.MaxRows
                    Me.FileListSheet.MaxRows += 1

                    FileListSheet.SetValue(FileListSheetColumns.FileName, number, IO.Path.GetFileNameWithoutExtension(order.Name))
                    FileListSheet.SetValue(FileListSheetColumns.Exists, number, FileListSheetExistsTypes.No)
                    _allExists = False
                Next

            Else
                ' Other systems show exactly one row per file order, named after the order even
                ' when nothing matches.
                For Each order As OrderEntity In GetMatchOrders(matchProcess)
                    Dim pathName As String

                    'EXISTONLYは無し対応に(Sis限定)
                    If order.ObjectType <> ObjectTypes.File Then
                        Continue For
                    End If

                    Dim index As Integer = Me.FileListSheet.MaxRows
                    Me.FileListSheet.MaxRows += 1

                    FileListSheet.SetValue(FileListSheetColumns.FileName, index, IO.Path.GetFileNameWithoutExtension(order.Name))
                    Dim files As New List(Of String)

                    If Not (String.IsNullOrEmpty(FileFolderTextBox.Text)) Then
                        files.AddRange(Directory.GetFiles(FileFolderTextBox.Text, order.Name))
                    End If

                    'EXISTONLYチェックは絶対必要
                    If (files.Count > 0) Then
                        ' When a pattern matches several files, only the first supplies the size
                        ' and time.
                        pathName = Path.Combine(FileFolderTextBox.Text, files(0))
                        Dim info As New FileInfo(pathName)

                        FileListSheet.SetValue(FileListSheetColumns.Size, index, info.Length)
                        FileListSheet.SetValue(FileListSheetColumns.Updated, index, info.LastWriteTime.ToString)
                        FileListSheet.SetValue(FileListSheetColumns.Exists, index, FileListSheetExistsTypes.Yes)

                    Else
                        ' No EXISTONLY exception applies here; every unmatched order blocks
                        ' uploading.
                        FileListSheet.SetValue(FileListSheetColumns.Exists, index, FileListSheetExistsTypes.No)
                        _allExists = False
                    End If

                Next

            End If

            '追加ファイル追加
            Dim modelManager As New SystemModelDefaultManager
            ' The model default is looked up again to test which added files it still accepts.
            Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)

            ' Added files are listed again only when the model default accepts them. Their rows
            ' are yellow, marked NotCover, and never affect _allExists.
            For Each info As FileInfo In _addFileList.FindAll(Function(x) modelDefault.IsAppendableFiles(x.FullName))
                Dim index As Integer = Me.FileListSheet.MaxRows
                Me.FileListSheet.MaxRows += 1
                Me.FileListSheet.Rows(index).BackColor = Me.AddFileColor

                FileListSheet.SetValue(FileListSheetColumns.FileName, index, IO.Path.GetFileNameWithoutExtension(info.FullName))
                FileListSheet.SetValue(FileListSheetColumns.Size, index, info.Length)
                FileListSheet.SetValue(FileListSheetColumns.Updated, index, info.LastWriteTime.ToString)
                FileListSheet.SetValue(FileListSheetColumns.Exists, index, FileListSheetExistsTypes.NotCover)
            Next

            ' Row heights are fitted once for the whole rebuilt sheet.
            Me.FileListSheet.AutofitRowHeightFix()
        Finally
            ' EndOperation runs even when the method leaves early or throws.
            Me.FileListSheet.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' アドオン追加ファイル
    ''' </summary>
    ''' <param name="filePaths"></param>
    ''' <remarks></remarks>
    Private Sub AddFileList(ByVal filePaths() As String)
        ' Appends rows for the new files only, without rebuilding the sheet, so the existing rows
        ' and _allExists are untouched.
        Try

            Dim newFiles As New List(Of FileInfo)
            For index = 0 To filePaths.Length - 1
                Dim filePath As String = filePaths(index)
                ' A path already in _addFileList is skipped. The comparison is an exact,
                ' case-sensitive match on FullName, so A.txt and a.txt in the same folder count as
                ' different files.
                If Not (_addFileList.Exists(Function(x) x.FullName = filePath)) Then
                    newFiles.Add(New FileInfo(filePath))
                End If
            Next

            _addFileList.AddRange(newFiles)
            FileListSheet.BeginOperation()

            For Each info As FileInfo In newFiles
                Dim index As Integer = Me.FileListSheet.MaxRows
                Me.FileListSheet.MaxRows += 1
                Me.FileListSheet.Rows(index).BackColor = Me.AddFileColor

                FileListSheet.SetValue(FileListSheetColumns.FileName, index, IO.Path.GetFileNameWithoutExtension(info.Name))
                FileListSheet.SetValue(FileListSheetColumns.Size, index, info.Length)
                FileListSheet.SetValue(FileListSheetColumns.Updated, index, info.LastWriteTime.ToString)
                FileListSheet.SetValue(FileListSheetColumns.Exists, index, FileListSheetExistsTypes.NotCover)
                ' Each new row's height is fitted on its own.
                Me.FileListSheet.AutofitRowHeight(index)
            Next
        Finally
            Me.FileListSheet.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' アドオンは存在　ログを出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OutputLogs()
        ' Logs are written only for the DynamicMap, DynamicMapCompact, SiS, Wifi and Inno servers.
        If Not (Me.SelectedServer = ServerTypes.DynamicMap) AndAlso _
            Not (Me.SelectedServer = ServerTypes.DynamicMapCompact) AndAlso _
            Not (Me.SelectedServer = ServerTypes.SiS) AndAlso _
            Not (Me.SelectedServer = ServerTypes.Wifi) AndAlso _
            Not (Me.SelectedServer = ServerTypes.Inno) Then
            Exit Sub
        End If

        Dim logs As New LogCollection
        For Each info As FileInfo In _addFileList

            Dim log As New LogEntity
            ' Directory separators become forward slashes in the logged name.
            log.FileName = info.FullName.Replace(Path.DirectorySeparatorChar, "/")
            log.Size = info.Length
            log.LastWriteDate = info.LastWriteTime
            logs.Add(log)
        Next

        ' The AddFileLog setting is a format string, relative to the application path, whose
        ' placeholder receives the current time as yyyyMMddHHmmss. The log's folder is created
        ' when it is missing.
        Dim logFile As String = Path.Combine(AppUtils.GetAppPath, String.Format(AppUtils.GetAppSetting("AddFileLog"), DateTime.Now.ToString("yyyyMMddHHmmss")))
        If Not IO.Directory.Exists(Path.GetDirectoryName(logFile)) Then
            IO.Directory.CreateDirectory(Path.GetDirectoryName(logFile))
        End If
        ' A model must be selected, because the log template path comes from its model default.
        Dim model As CorrespondenceModel = CType(Me.TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
        Dim managerDefault As New SystemModelDefaultManager
        Dim objDefault As SystemModelDefault = managerDefault.GetSystemModelDefault(model.SystemType, model.No, True)

        Using logWriter As New LogStream(logFile, objDefault.GetTemplateFullPath)
            logWriter.Write(logs)
        End Using
    End Sub

    ''' <summary>
    ''' 新住所
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNewAddress() As String

        ' Only the Wifi server gets an address; every other server gets an empty string.
        If Not (Me.SelectedServer = ServerTypes.Wifi) Then
            Return String.Empty
        End If

        Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
        Dim managerDefault As New SystemModelDefaultManager
        Dim objDefault As SystemModelDefault = managerDefault.GetSystemModelDefault(model.SystemType, model.No, True)

        Dim defManager As New DefSettingManager
        defManager.Load(objDefault.GetTemplateFullPath)

        ' Loads the settings from the model's template and asks them for the address that belongs
        ' to the upload folder path.
        Return defManager.GetAddressFromInterface(Me.FileFolderTextBox.Text)
    End Function

#End Region

#Region "モデル名"
    Private Sub ChangeModelName()
        ChangeModelName(False)
    End Sub

    ''' <summary>
    ''' Rebinds the model list for SelectedSystem; the combo is locked when there is one model or
    ''' none.
    ''' </summary>
    Private Sub ChangeModelName(ByVal isSetDefault As Boolean)

        Dim models As CorrespondenceModelCollection = Parameter.SystemModelNameEntity.GetCorrespondenceModelCollection(Me.SelectedSystem)
        Me.TargetSystemModelComboBox.DataSource = models.ToList
        Me.TargetSystemModelComboBox.DisplayMember = "ModelName"
        Me.TargetSystemModelComboBox.Enabled = models.Count > 1

        ' The default model is selected only when asked for and only when there is a choice.
        If (isSetDefault) AndAlso (Me.TargetSystemModelComboBox.Enabled) Then
            SetModelName(models.GetDefaultModel())
        End If
    End Sub

    Private Sub SetModelName(ByVal systemType As SystemTypes, ByVal modelNo As Int32)

        ' Looks up the model by system and number, then selects it by number; an unknown model
        ' changes nothing.
        Dim model As CorrespondenceModel = Parameter.SystemModelNameEntity.GetCorrespondenceModel(systemType, modelNo)
        SetModelName(model)
    End Sub

    Private Sub SetModelName(ByVal setModel As CorrespondenceModel)

        If setModel Is Nothing Then
            Exit Sub
        End If

        ' Matching uses No only; when nothing matches, the current selection stays.
        Dim models As List(Of CorrespondenceModel) = CType(Me.TargetSystemModelComboBox.DataSource, List(Of CorrespondenceModel))
        For index = 0 To models.Count - 1
            Dim model As CorrespondenceModel = models(index)

            If (model.No = setModel.No) Then
                TargetSystemModelComboBox.SelectedIndex = index
                Exit Sub
            End If
        Next
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' 追加 必須じゃないファイルを判定
    ''' </summary>
    ''' <param name="selectedAdditionalFiles"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetInvalidFileAsAdditional(ByVal selectedAdditionalFiles() As String) As String()
        ' Returns the chosen files that no file order of the AddOn process accepts. Without an
        ' uploader or an AddOn process, every file passes.
        Dim model As CorrespondenceModel = CType(TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
        Dim uploader As UploaderEntity = GetUploader(model.SystemType, model.TargetServerType, model.Update)

        If uploader Is Nothing Then
            Return New String() {}
        End If

        Dim additionalProcess As ProcessEntity = GetProcess(uploader, ProcessTypes.UploadAddOn)

        If additionalProcess Is Nothing Then
            Return New String() {}
        End If

        Dim result As New List(Of String)

        For Each selectedAdditionalFile As String In selectedAdditionalFiles
            Dim alreadyContaintsPattern As Boolean = False

            For Each order As OrderEntity In GetMatchOrders(additionalProcess)
                If order.ObjectType <> ObjectTypes.File Then
                    Continue For
                End If
                Dim pattern As String = order.Name
                ' Order names are used as regular expressions, ignoring case, and IsMatch searches
                ' anywhere in the file name. The pattern abc matches xabcy.txt unless it is
                ' anchored with ^ and $.
                Dim fileRegex As New Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.CultureInvariant)

                If fileRegex.IsMatch(IO.Path.GetFileName(selectedAdditionalFile)) Then
                    alreadyContaintsPattern = True
                    Exit For
                End If
            Next

            If Not (alreadyContaintsPattern) Then
                result.Add(selectedAdditionalFile)
            End If
        Next

        Return result.ToArray

    End Function

#Region "取得"
    ''' <summary>
    ''' 設定ファイル取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSettings() As Settings

        ' Reads the settings from the data file path on every call. Nothing is cached, so each
        ' caller sees the file as it is at that moment.
        Dim settingReader As New SettingManager
        Return settingReader.Read(DataFileTextBox.Text)

    End Function

    ''' <summary>
    ''' 条件一致一覧取得
    ''' </summary>
    ''' <param name="targetProcess"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMatchOrders(ByVal targetProcess As ProcessEntity) As OrderEntity()

        ' Orders are matched against settings read freshly from the current data file.
        Return targetProcess.GetMatchOrders(Me.GetSettings())

    End Function
#End Region

End Class
