' Handles menu, window and title-bar behaviour for the configuration window that edits a set of
' setting sheets, as one part of a partial class. The IsEdited setter is the one place that keeps
' the title bar in step with unsaved changes, and FormClosing reads the same _isEdited flag to
' decide whether to ask before closing. Most menu handlers do no work of their own: they forward
' to a toolbar button's Click handler or call PerformClick on it. Each EnabledChanged handler
' copies the menu item's Enabled state onto its button. The USB output items run FixSheetValue,
' then CheckSaveFile, then OutputToUsb, and send each exception type to its own display helper.
Imports System.IO
Imports PSC.Framework.Common
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "コントロール"

#End Region

#Region "プロパティ"

    ''' <summary>システム定義情報を取得します。</summary>
    Public Property SystemDefault() As SystemModelDefault
        Get
            ' Returns the stored reference itself, so the instance handed to MailSettingDialog in
            ' OperationMailToolStripMenuItem_Click is the one this window holds.
            Return _SystemDefault
        End Get
        Set(value As SystemModelDefault)
            _SystemDefault = value
        End Set
    End Property

    ''' <summary>ファイルパスを取得または設定します。</summary>
    ''' <remarks>
    ''' 　　ファイル名を取得できるよう、ファイルパスを記録しておきます。
    ''' </remarks>
    <System.ComponentModel.Browsable(False)>
    Public Property FilePath() As String

    ''' <summary>ファイル名を取得します。</summary>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property FileName() As String
        Get
            ' Path.GetFileName keeps only the text after the last directory separator, so
            ' "folder\plant.dat" gives "plant.dat"; when FilePath is Nothing it returns Nothing.
            ' The result feeds both the title bar in IsEdited and the close prompt in FormClosing.
            Return Path.GetFileName(FilePath)
        End Get
    End Property

    ''' <summary>コントロールに対する設定を取得します。</summary>
    <System.ComponentModel.Browsable(False)>
    Public Property Settings() As Settings
        Get
            ' Settings is shared with MailSettingDialog and with the central address check
            ' handler, which writes into Settings.OptionSetting; it must be assigned before either
            ' of them runs.
            Return _Settings
        End Get
        Set(value As Settings)
            _Settings = value
        End Set
    End Property

#Region "編集フラグ"

    ''' <summary>
    ''' 　　コントロールが編集されたかどうかを取得または設定します。
    ''' </summary>
    ''' <remarks>
    ''' 　　ファイルを開いている場合は、編集されたかどうかをタイトルに表示します。
    ''' </remarks>
    Public Property IsEdited() As Boolean
        Get
            Return _isEdited
        End Get
        Set(value As Boolean)
            ' While _isRun is True the assignment is dropped entirely, so neither the flag nor the
            ' title changes during that state.
            If _isRun Then Return
            ' The flag is stored before the path check below, so a window with no file still
            ' records edits, and FormClosing will still prompt for it.
            _isEdited = value

            ' With no file path there is no file name to show, so the title is left unchanged.
            If String.IsNullOrEmpty(FilePath) Then Return

            ' The title is rebuilt in the form "name - suffix", with an asterisk after the name
            ' when there are unsaved edits.
            If _isEdited Then
                ' Ordinal search finds the last " - "; the test > 0 requires a separator that is
                ' not at the very start. Example: for "plant.dat - Config" the index is 9, so
                ' Substring(12) yields "Config" and the title becomes "plant.dat* - Config".
                ' Repeating the assignment gives the same title, because only the text after the
                ' separator is kept.
                If Text.LastIndexOf(" - ", StringComparison.Ordinal) > 0 Then
                    Text = $"{FileName}* - {Text.Substring(Text.LastIndexOf(" - ", StringComparison.Ordinal) + 3)}"
                Else
                    ' With no separator yet, such as a bare "Config", the whole current title
                    ' becomes the suffix: "plant.dat* - Config".
                    Text = $"{FileName}* - {Text}"
                End If
            Else
                ' Clearing the flag rebuilds the title the same way without the asterisk, so
                ' "plant.dat* - Config" returns to "plant.dat - Config".
                If Text.LastIndexOf(" - ", StringComparison.Ordinal) > 0 Then
                    Text = $"{FileName} - {Text.Substring(Text.LastIndexOf(" - ", StringComparison.Ordinal) + 3)}"
                Else
                    Text = $"{FileName} - {Text}"
                End If
            End If
        End Set
    End Property

#End Region
#End Region

#Region "ীシートモード周り"

#Region "プロパティ"

    ''' <summary>管理者モードかどうかを取得します。</summary>
    <System.ComponentModel.Browsable(False)>
    Public Property IsSecretMode() As Boolean
        Get
            ' A plain stored flag; nothing in this part reads it.
            Return _IsSecretMode
        End Get
        Set(value As Boolean)
            _IsSecretMode = value
        End Set
    End Property

    ''' <summary>すべての設定シートを取得します。</summary>
    <System.ComponentModel.Browsable(False)>
    Private ReadOnly Property SettingSheets() As SettingSheet()
        Get
            ' In Visual Basic, Dim result(24) sets the upper bound, so the array has 25 slots,
            ' indexes 0 to 24. A new array is built on each read, so callers may reorder or change
            ' it without affecting the form. The elements are still the live sheet controls.
            Dim result(24) As SettingSheet
            result(0) = shtSystem
            result(1) = shtServerSetting
            result(2) = shtIOKitSetting
            result(3) = shtInterfaceAddress
            result(4) = shtInterfaceSettingDio
            result(5) = shtInterfaceSettingPulse
            result(6) = BuiltInIoChannelSheet
            result(7) = shtOutdoor
            result(8) = shtIndoor
            result(9) = shtCustom
            result(10) = shtZoneNameSetting
            result(11) = DemandIndoorSheet
            result(12) = DemandOutdoorSheet
            result(13) = ControlLinkSheet
            result(14) = ControlObjectSheet
            result(15) = ControlPrioritySheet
            result(16) = ControlPartnerSheet
            result(17) = ControlForeignDeviceSheet
            result(18) = ControlDemandSheet
            result(19) = ControlFireAlarmSheet
            result(20) = ControlPowerOutageSheet
            result(21) = ControlSecuritySheet
            result(22) = ControlPrivatePowerGenerationSheet
            result(23) = ControlGeneralSheet
            result(24) = ControlModeSheet
            Return result
        End Get
    End Property

    ''' <summary>屋内コントロールモードのすべての設定シートを取得します。</summary>
    <System.ComponentModel.Browsable(False)>
    Private ReadOnly Property ControlIndoorSheets() As SettingSheet()
        Get
            ' result(5) gives six slots, indexes 0 to 5. Every sheet here also appears in
            ' SettingSheets, at indexes 18 to 23 in the same order.
            Dim result(5) As SettingSheet
            result(0) = ControlDemandSheet
            result(1) = ControlFireAlarmSheet
            result(2) = ControlPowerOutageSheet
            result(3) = ControlSecuritySheet
            result(4) = ControlPrivatePowerGenerationSheet
            result(5) = ControlGeneralSheet
            Return result
        End Get
    End Property

#End Region
#End Region

#Region "ウィンドウイベント"

    ''' <summary>
    ''' 　　ウィンドウがアクティブになる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub SystemConfigurationWindow_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

        ' A Static local keeps its value between calls. New Boolean() starts it as False, so the
        ' block below runs only on the first activation.
        Static isActivate As New Boolean()

        If Not isActivate Then
            ' Pending window messages are processed before the owner is hidden.
            Application.DoEvents()
            ' The owner is hidden only when one exists. Later activations skip this block, so
            ' nothing here shows the owner again.
            If Not Me.Owner Is Nothing Then
                Me.Owner.Hide()
            End If
            isActivate = True
        End If

    End Sub

    ''' <summary>
    ''' 　　ウィンドウが閉じられる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub SystemConfigurationWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try

            ' With no unsaved edits the close proceeds without a prompt. SavePosition becomes
            ' False when the window is minimized and True otherwise.
            If Not _isEdited Then
                SavePosition = (WindowState <> FormWindowState.Minimized)
                Return
            End If

            ' The prompt text comes from MessageManager with the file name in place of {0}. For a
            ' file that has never been saved, FileName is Nothing, and String.Format puts an empty
            ' string there.
            Dim msg As String = String.Format(MessageManager.GetMessage(Sheets.MessageInfomation.終了確認), FileName)
            ' Three outcomes. Cancel keeps the window open. Yes saves and closes only when the
            ' save reports success. No falls through the Select, so the form closes unsaved and
            ' SavePosition is left as it was.
            Select Case MessageBox.Show(msg, Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Cancel

                    e.Cancel = True

                Case DialogResult.Yes

                    Dim isSave As Boolean = False

                    ' With no path yet, the overload without an argument is used. Otherwise the
                    ' file is saved back to the recorded FilePath.
                    If String.IsNullOrEmpty(FilePath) Then
                        isSave = SaveFile()
                    Else
                        isSave = SaveFile(FilePath)
                    End If

                    ' SaveFile returning False keeps the form open, so edits are not discarded by
                    ' a save that did not complete.
                    If Not isSave Then
                        e.Cancel = True
                        Return
                    End If

                    ' SavePosition is set only after a successful save, using the same minimized
                    ' test as the unedited path.
                    SavePosition = (WindowState <> FormWindowState.Minimized)
            End Select

        Catch ex As Exception
            ' An exception thrown while prompting or saving is shown, but e.Cancel is left as it
            ' was at that moment, so the close continues unless it had already been cancelled.
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "ファイルメニュー"

    ''' <summary>
    ''' 　　保存してアップロードメニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileUploadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileUploadToolStripMenuItem.Click
        ' The toolbar handler is called directly with the menu item as sender, so both entry
        ' points share one implementation.
        tsbUpload_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　保存してアップロードメニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileUploadToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles FileUploadToolStripMenuItem.EnabledChanged
        ' Synchronisation runs one way only, from menu item to toolbar button; changing the
        ' button's Enabled does not update the menu item.
        tsbUpload.Enabled = FileUploadToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　定義ファイル出力メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileDefOutputToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileDefOutputToolStripMenuItem.Click
        ' Reuses the toolbar output handler, passing the menu item as sender.
        tsbOutput_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　データの保存メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileSaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileSaveToolStripMenuItem.Click
        ' Plain save shares tsbSave_Click, whereas the "save as" item below calls SaveFile itself.
        tsbSave_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　名前を付けてデータを保存するがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileNewSaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileNewSaveToolStripMenuItem.Click
        Try

            ' A True result from FixSheetValue stops the command before anything is written.
            If FixSheetValue() Then Return
            ' The overload without a path is used even when FilePath is already set, which is what
            ' separates this item from the plain save item. Its Boolean result is not used here.
            SaveFile()

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 　　USBメモリへ出力メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileUsbOutputToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileUsbOutputToolStripMenuItem.Click
        Try

            If FixSheetValue() Then Return
            ' Output needs both steps to pass, in order: FixSheetValue must return False, then
            ' CheckSaveFile must return True.
            If Not CheckSaveFile() Then Return

            ' UsbOutputTypes.Usually selects the normal output. The All Files item differs only in
            ' passing AllFile.
            OutputToUsb(UsbOutputTypes.Usually)

        Catch ex As InadequateInputException
            ShowSheetsInadequateInputException(ex)
        Catch ex As OperationCanceledException
            'Do not thing.
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 　　USBメモリへ出力(全てファイル)メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileAllFileOutputToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileAllFileOutputToolStripMenuItem.Click
        Try

            If FixSheetValue() Then Return
            If Not CheckSaveFile() Then Return

            ' Same guard sequence and exception routing as the normal USB output, but with
            ' UsbOutputTypes.AllFile.
            OutputToUsb(UsbOutputTypes.AllFile)

        Catch ex As InadequateInputException
            ShowSheetsInadequateInputException(ex)
        Catch ex As OperationCanceledException
            'Do not thing.
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 　　閉じるメニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub FileCloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileCloseToolStripMenuItem.Click
        ' Close raises FormClosing, so the unsaved-changes prompt and its Cancel path apply to
        ' this menu item too.
        Me.Close()
    End Sub

#End Region

#Region "操作メニュー"

    ''' <summary>
    ''' 　　レベル切替メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationLevelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationLevelToolStripMenuItem.Click
        ' Forwards to the toolbar level button's handler with the menu item as sender.
        tsbLevel_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　ツリー表示メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationTreeDisplayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationTreeDisplayToolStripMenuItem.Click
        ' The menu item and the toolbar button share one handler for tree display.
        TreeDisplayToolStripButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　絞り込み設定メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationFilteringToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationFilteringToolStripMenuItem.Click
        ' The filtering menu item reuses tsbMonthlyTenant_Click as it stands.
        tsbMonthlyTenant_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の新規作成メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameNewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameNewToolStripMenuItem.Click
        ' The zone name commands below follow one pattern: a Click forwarder plus an
        ' EnabledChanged mirror, so the menu item's state decides the button's state.
        tsbZoneNameNew_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の新規作成メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameNewToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameNewToolStripMenuItem.EnabledChanged
        ' Keeps the toolbar button's availability equal to the menu item's after each change of
        ' the menu item.
        tsbZoneNameNew.Enabled = OperationZoneNameNewToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の複製メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameCopyToolStripMenuItem.Click
        tsbZoneNameCopy_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の複製メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameCopyToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameCopyToolStripMenuItem.EnabledChanged
        tsbZoneNameCopy.Enabled = OperationZoneNameCopyToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の複数複製メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameMultiCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameMultiCopyToolStripMenuItem.Click
        tsbZoneNameMultiCopy_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の複数複製メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameMultiCopyToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameMultiCopyToolStripMenuItem.EnabledChanged
        tsbZoneNameMultiCopy.Enabled = OperationZoneNameMultiCopyToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の削除メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameDeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameDeleteToolStripMenuItem.Click
        tsbZoneNameDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の削除メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameDeleteToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameDeleteToolStripMenuItem.EnabledChanged
        tsbZoneNameDelete.Enabled = OperationZoneNameDeleteToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の挿入メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameInsertToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameInsertToolStripMenuItem.Click
        ' PerformClick raises the button's own Click event, and ToolStripItem.PerformClick does
        ' nothing while the button is disabled. The mirror below keeps that state equal to the
        ' menu item's.
        tsbZoneNameInsert.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の挿入メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameInsertToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameInsertToolStripMenuItem.EnabledChanged
        tsbZoneNameInsert.Enabled = OperationZoneNameInsertToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　連番設定メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameNumberingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameNumberingToolStripMenuItem.Click
        ' Raises the numbering button's Click through PerformClick instead of calling a handler
        ' directly.
        tsbZoneNameNumbering.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の連番設定メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameNumberingToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameNumberingToolStripMenuItem.EnabledChanged
        tsbZoneNameNumbering.Enabled = OperationZoneNameNumberingToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の行移動(上)メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameUpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameUpToolStripMenuItem.Click
        ' Row move up for zone names goes through the button's Click event, so any handler
        ' attached to that button runs.
        ZoneNameUpToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の行移動(上)メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameUpToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameUpToolStripMenuItem.EnabledChanged
        ZoneNameUpToolStripButton.Enabled = OperationZoneNameUpToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の行移動(下)メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameDownToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameDownToolStripMenuItem.Click
        ZoneNameDownToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　ゾーン名の行移動(下)メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameDownToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameDownToolStripMenuItem.EnabledChanged
        ZoneNameDownToolStripButton.Enabled = OperationZoneNameDownToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　月次テナント設定メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameSetTenantToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationZoneNameSetTenantToolStripMenuItem.Click
        ' The tenant setting command goes through PerformClick, like the other row commands in
        ' this group.
        ZoneNameSetTenantToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　月次テナント設定メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationZoneNameSetTenantToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationZoneNameSetTenantToolStripMenuItem.EnabledChanged
        ZoneNameSetTenantToolStripButton.Enabled = OperationZoneNameSetTenantToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室外機の新規作成メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorNewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationOutdoorNewToolStripMenuItem.Click
        ' The outdoor unit commands repeat the zone name pattern: direct handler calls for new,
        ' copy, multi-copy and delete, and PerformClick for insert.
        tsbOutdoorNew_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室外機の新規作成メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorNewToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationOutdoorNewToolStripMenuItem.EnabledChanged
        tsbOutdoorNew.Enabled = OperationOutdoorNewToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室外機の複製メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationOutdoorCopyToolStripMenuItem.Click
        tsbOutdoorCopy_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室外機の複製メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorCopyToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationOutdoorCopyToolStripMenuItem.EnabledChanged
        tsbOutdoorCopy.Enabled = OperationOutdoorCopyToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室外機の複数複製メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorMultiCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationOutdoorMultiCopyToolStripMenuItem.Click
        tsbOutdoorMultiCopy_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室外機の複数複製メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorMultiCopyToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationOutdoorMultiCopyToolStripMenuItem.EnabledChanged
        tsbOutdoorMultiCopy.Enabled = OperationOutdoorMultiCopyToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室外機の削除メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorDeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationOutdoorDeleteToolStripMenuItem.Click
        tsbOutdoorDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室外機の削除メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorDeleteToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationOutdoorDeleteToolStripMenuItem.EnabledChanged
        tsbOutdoorDelete.Enabled = OperationOutdoorDeleteToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室外機の挿入メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorInsertToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationOutdoorInsertToolStripMenuItem.Click
        ' Insert uses PerformClick, so it inherits the button's disabled state as well as its
        ' Click handlers.
        tsbOutdoorInsert.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　室外機の挿入メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationOutdoorInsertToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationOutdoorInsertToolStripMenuItem.EnabledChanged
        tsbOutdoorInsert.Enabled = OperationOutdoorInsertToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の新規作成メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorNewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorNewToolStripMenuItem.Click
        ' Indoor unit commands follow the same forwarding pattern; row moves and clear go through
        ' PerformClick on their buttons.
        tsbIndoorNew_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室内機の新規作成メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorNewToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorNewToolStripMenuItem.EnabledChanged
        tsbIndoorNew.Enabled = OperationIndoorNewToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の複製メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorCopyToolStripMenuItem.Click
        tsbIndoorCopy_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室内機の複製メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorCopyToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorCopyToolStripMenuItem.EnabledChanged
        tsbIndoorCopy.Enabled = OperationIndoorCopyToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の複数複製メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorMultiCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorMultiCopyToolStripMenuItem.Click
        tsbIndoorMultiCopy_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室内機の複数複製メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorMultiCopyToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorMultiCopyToolStripMenuItem.EnabledChanged
        tsbIndoorMultiCopy.Enabled = OperationIndoorMultiCopyToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の削除メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorDeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorDeleteToolStripMenuItem.Click
        tsbIndoorDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　室内機の削除メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorDeleteToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorDeleteToolStripMenuItem.EnabledChanged
        tsbIndoorDelete.Enabled = OperationIndoorDeleteToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の挿入メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorInsertToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorInsertToolStripMenuItem.Click
        tsbIndoorInsert.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　室内機の挿入メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorInsertToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorInsertToolStripMenuItem.EnabledChanged
        tsbIndoorInsert.Enabled = OperationIndoorInsertToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の行移動(上)メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorUpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorUpToolStripMenuItem.Click
        ' The move-up command is carried out by whatever handles IndoorUpToolStripButton's Click.
        IndoorUpToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　室内機の行移動(上)メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorUpToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorUpToolStripMenuItem.EnabledChanged
        IndoorUpToolStripButton.Enabled = OperationIndoorUpToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機の行移動(下)メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorDownToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorDownToolStripMenuItem.Click
        IndoorDownToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　室内機の行移動(下)メニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorDownToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorDownToolStripMenuItem.EnabledChanged
        IndoorDownToolStripButton.Enabled = OperationIndoorDownToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　室内機のクリアメニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorClearToolStripMenuItem.Click
        ' Clear is raised on IndoorClearToolStripButton, so it does nothing while that button is
        ' disabled.
        IndoorClearToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' 　　室内機のクリアメニューの使用可能状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorClearToolStripMenuItem_EnabledChanged(sender As Object, e As EventArgs) Handles OperationIndoorClearToolStripMenuItem.EnabledChanged
        IndoorClearToolStripButton.Enabled = OperationIndoorClearToolStripMenuItem.Enabled
    End Sub

    ''' <summary>
    ''' 　　同じゾーンの追加メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorZoneAddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorZoneAddToolStripMenuItem.Click
        Try
            ' AppendZone is wrapped so that any exception is shown instead of escaping the menu
            ' event.
            AppendZone()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 　　ゾーン編集メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorZoneEditToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorZoneEditToolStripMenuItem.Click
        ' Zone editing shares the toolbar handler and has no Try block here.
        tsbZoneEdit_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 　　同じゾーンの削除メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationIndoorZoneDeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationIndoorZoneDeleteToolStripMenuItem.Click
        Try
            ' Same error handling as the zone add item: any exception from RemoveZone is shown.
            RemoveZone()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 　　メール設定メニューがクリックされる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub OperationMailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OperationMailToolStripMenuItem.Click
        Try
            ' Using disposes the dialog when the block ends, including when an exception leaves it
            ' early.
            Using dialog As New MailSettingDialog()
                ' The dialog receives the window's Parameter, SystemDefault and Settings
                ' references, so its changes act on the objects this window holds.
                dialog.Parameter = Parameter
                dialog.SystemDefault = SystemDefault
                dialog.Settings = Settings
                ' Only an OK result marks the configuration as edited; any other result leaves the
                ' edited state alone.
                If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The guard skips the setter when the flag is already set, which avoids
                    ' rebuilding the title again.
                    If Not IsEdited Then IsEdited = True
                End If
            End Using
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "ツールメニュー"

    ''' <summary>
    ''' 　　集中アドレスチェックメニューのチェック状態が変わる時に発生します。
    ''' </summary>
    ''' <param name="sender">イベント発生源</param>
    ''' <param name="e">イベント情報</param>
    Private Sub ToolCentralAddressToolStripMenuItem_CheckedChanged(sender As Object, e As EventArgs) Handles ToolCentralAddressToolStripMenuItem.CheckedChanged
        Try
            ' CheckedChanged also fires when Checked is set from code, so loading a value into the
            ' menu item updates Settings too. A Settings of Nothing throws here, and the catch
            ' below shows the error.
            Settings.OptionSetting.CentralAddresCheck = ToolCentralAddressToolStripMenuItem.Checked
            ' Column 2 of the indoor sheet is shown only while the check is on: Checked True sets
            ' Hidden to False.
            shtIndoor.Columns(2).Hidden = Not Settings.OptionSetting.CentralAddresCheck
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

End Class
