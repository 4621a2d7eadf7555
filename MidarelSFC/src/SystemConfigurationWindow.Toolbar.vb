' Toolbar and menu handlers for the system configuration window. Each click opens a dialog or
' drives a sheet helper (IndoorSheets, OutdoorSheets, ControlObjectSheets) over the window's
' shared Settings and grid sheets. Afterwards it refreshes the menus, the zone tree and the
' IsEdited flag. Most handlers wrap their work in Try and pass failures to
' ShowSheetsInadequateInputException, ShowApplicationException or ShowException, so throwing an
' ApplicationException is also how a limit is reported to the user. The indoor-unit handlers set a
' wait cursor and restore it in Finally, which runs even after an early Return. Save and output
' first call FixSheetValue and stop if it returns True.
Imports PSC.Framework.Net
Imports ElTabelleForm41 = GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control

Imports Midarel.Components.Forms.Helpers
Imports Midarel.SFC.Utility
Imports PSC.Framework.Util

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " 宣言 "

#End Region

#Region " メニュー・ツールバー "

#Region " 編集 "

    ''' <summary>
    ''' Opens the BACnet settings dialog over the window's own Settings and SheetSetting. Only an OK
    ''' result re-applies the BACnet input limits and the object hiding to the control object sheet
    ''' and marks the document edited.
    ''' </summary>
    Private Sub ToolBACnetSettingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBACnetSettingToolStripMenuItem.Click
        Try
            Using setting As New BACnetSettingDialog

                setting.Settings = Me.Settings
                setting.SheetSetting = Me.SheetSetting
                setting.IsSecretMode = Me.IsSecretMode
                ' Cancel returns inside Using, so the dialog is still disposed, nothing is
                ' re-applied and IsEdited is left unchanged.
                If setting.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                    Return
                End If

                'シート設定を再反映
                Me.ChangeInputLimitValueBACnet()
                ' The helper is built fresh on each call, so it works on the Settings the dialog
                ' has just changed; which objects are hidden depends on the current secret mode.
                Dim objectSheets As New Sheets.ControlObjectSheets(Me.ControlObjectSheet, Me.Settings)
                objectSheets.ChangeObjectHidden(Me.IsSecretMode)

                Me.IsEdited = True
            End Using
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

#End Region

#Region " ヘルプ "
    ''' <summary>
    ''' Shows the version splash. Outside secret mode the splash gets a clickable range and a
    ''' password dialog; an OK result then switches both this window and its owner into secret mode.
    ''' </summary>
    Private Sub HelpVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpVersionToolStripMenuItem.Click
        Try
            Using dlg As New SplashWindow

                ' In secret mode the splash is shown without these, and only its plain dialog
                ' result decides the step below.
                If Not Me.IsSecretMode Then
                    dlg.CanRollChange = True
                    dlg.SetClickableRange()
                    dlg.RollDialog = New PasswordDialog()
                End If

                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Me.IsSecretMode = True
                    ' DirectCast requires the owner to be a MainWindow; any other owner raises
                    ' InvalidCastException, which the Catch reports.
                    Dim window As MainWindow = DirectCast(Me.Owner, MainWindow)
                    window.IsSecretMode = True
                    Me.ChangeSecretModeVisible()
                End If
            End Using
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

#Region " webに反映 "
    ''' <summary>
    ''' Hands the current parameter, system, server, model number, file path and secret mode to the
    ''' upload window. Its dialog result is not inspected, so nothing in this window changes after
    ''' it closes.
    ''' </summary>
    Private Sub tsbUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbUpload.Click
        Try
            Using setting As New UploadWindow
                setting.Parameter = Me.Parameter
                setting.SelectedSystem = Me.Settings.SystemType
                setting.SelectedServer = Me.Settings.ServerType
                setting.SelectedModelNo = Me.Settings.SystemModelNo
                setting.SelectedFile = FilePath
                setting.IsSecretMode = Me.IsSecretMode

                setting.ShowDialog(Me)
            End Using

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

#Region " ファイル出力 "
    ''' <summary>
    ''' Saves the settings and then runs Output; Output runs only when the save reports success.
    ''' </summary>
    Private Sub tsbOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOutput.Click
        Try
            ' A True result from FixSheetValue stops the handler before any save.
            If Me.FixSheetValue() Then Return

            Dim Result As Boolean = False

            ' With no file path yet, the parameterless SaveFile overload is used. Otherwise the
            ' user confirms overwriting the file named by FileName, and Cancel leaves Result
            ' False, so nothing is output.
            If String.IsNullOrEmpty(FilePath) Then
                Result = SaveFile()
            Else
                If MessageBox.Show(String.Format(Me.MessageManager.GetMessage(226), FileName), Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                    Result = SaveFile(FilePath)
                End If
            End If

            If Not Result Then
                Return
            End If

            Me.Output()

        Catch ex As Sheets.InadequateInputException
            Me.ShowSheetsInadequateInputException(ex)
        Catch ex As OperationCanceledException
        Catch ex As ApplicationException
            ' An OperationCanceledException is caught by the empty handler just above this one, so
            ' a cancelled operation ends without any message.
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

#End Region

#Region " 上書き保存 "

    ''' <summary>
    ''' Overwrite-save. Unlike output, it skips the confirmation when IsEdited is False, so an
    ''' unchanged file is written again without asking; every exception goes to ShowException.
    ''' </summary>
    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSave.Click
        Try
            If Me.FixSheetValue() Then Return
            If String.IsNullOrEmpty(FilePath) Then
                Me.SaveFile()
            Else
                Dim message As String = String.Format(Me.MessageManager.GetMessage(226), FileName)
                ' OrElse short-circuits, so the message box appears only when there are edits.
                If Not Me.IsEdited OrElse MessageBox.Show(message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                    Me.SaveFile(FilePath)
                End If
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

#Region " USB出力 "

    Private Sub UsbOutputToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsbOutputToolStripButton.Click
        Try
            ' Reuses the File menu's USB output handler and passes the toolbar's sender and
            ' arguments through.
            FileUsbOutputToolStripMenuItem_Click(sender, e)

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

#Region " レベル設定 "
    ''' <summary>
    ''' Opens the level dialog and, after OK, refreshes the zone name tag captions from the changed
    ''' settings. This handler has no Try, so exceptions from the dialog or the caption refresh
    ''' propagate to the caller.
    ''' </summary>
    Private Sub tsbLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbLevel.Click
        Using frm As New LevelSettingDialog()
            frm.SystemDefault = Me.SystemDefault
            frm.Settings = Me.Settings
            frm.SheetSetting = Me.SheetSetting

            If frm.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Return
            End If
            If Not Me.IsEdited Then
                Me.IsEdited = True
            End If
            Me.ChangeZoneNameTagCaption()
        End Using
    End Sub

#End Region

#Region " ゾーン設定 "

#Region "ゾーン表示"
    ''' <summary>
    ''' Runs the input check that matches the system type, then shows the shared tree dialog. System
    ''' types not listed skip the check, and a check that throws InadequateInputException or
    ''' ApplicationException stops before the dialog opens.
    ''' </summary>
    Private Sub TreeDisplayToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeDisplayToolStripButton.Click
        Try
            Select Case Me.Settings.SystemType

                Case Midarel.SystemTypes.ComlyController, Midarel.SystemTypes.HotWaterSupplyIndoor, Midarel.SystemTypes.HotWaterSupplyOutdoor, Midarel.SystemTypes.GroupBasedModels     '対応システム
                    Me.CheckCompliant()

                Case Midarel.SystemTypes.TouchScreen, Midarel.SystemTypes.IntelligentTouch, Midarel.SystemTypes.SimultaneousCoolingAndHeatingModels
                    Me.CheckTouchScreen()
                Case Midarel.SystemTypes.CloudWebCarrier
                    Me.CheckWebBased()               'WebBased

                    '2012 bacnet増設
                Case Midarel.SystemTypes.BACnet
                    Me.CheckBACnet()

                Case Midarel.SystemTypes.ChillerRemote
                    Me.CheckChillerRemote()

            End Select
            ' _treeDialog is a field reused across clicks; this handler does not dispose it.
            Me._treeDialog.ShowDialog(Me)


        Catch ex As Sheets.InadequateInputException
            Me.ShowSheetsInadequateInputException(ex)
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

    Private Sub tsbZoneAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneAdd.Click
        Try
            Me.AppendZone()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub tsbZoneEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneEdit.Click
        ' Delegates to the zone change menu handler without a Try of its own, so error handling is
        ' left to that handler.
        Me.ZoneChangeToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub tsbZoneDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneDelete.Click
        Try
            Me.RemoveZone()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

#Region " 室内機設定 "
    ''' <summary>
    ''' Adds one indoor row, limited by system type: 512 rows for IntelligentTouch and
    ''' SimultaneousCoolingAndHeatingModels, 128 for ComlyController, the hot-water types and
    ''' GroupBasedModels, and GetMaxIndoor for the rest. Reaching the limit throws
    ''' ApplicationException with message 282, which the Catch shows.
    ''' </summary>
    Private Sub tsbIndoorNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbIndoorNew.Click
        Dim prevCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            Select Case Me.Settings.SystemType
                Case Midarel.SystemTypes.IntelligentTouch, Midarel.SystemTypes.SimultaneousCoolingAndHeatingModels       '対応システム

                    ' MaxRows is the current row count, so at 511 rows one more can be added, and
                    ' at 512 the limit message appears.
                    If Me.shtIndoor.MaxRows < 512 Then
                        Dim Sheets As New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Me.Settings.ZoneSetting)
                        Sheets.Add()
                    Else
                        Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                    End If

                    '２ーＭｇｒや豊作系、GB系は128が上限
                Case Midarel.SystemTypes.ComlyController, Midarel.SystemTypes.HotWaterSupplyIndoor, Midarel.SystemTypes.HotWaterSupplyOutdoor, Midarel.SystemTypes.GroupBasedModels
                    If Me.shtIndoor.MaxRows < 128 Then
                        Dim Sheets As New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Me.Settings.ZoneSetting)
                        Sheets.Add()
                    Else
                        Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                    End If

                ' The Web types have no count limit here. The row goes into the zone selected in
                ' the tree, and nothing happens unless that node's Tag is a ZoneComposite. Only
                ' this branch sets IsEdited.
                Case Midarel.SystemTypes.CloudWebCarrier, Midarel.SystemTypes.Web

                    If Me.ZoneTreeView.SelectedNode Is Nothing Then
                        Return
                    Else
                        If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite Then
                            Dim Sheets As Sheets.IndoorSheets
                            Dim Zone As Midarel.Entity.ZoneComposite
                            Zone = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)

                            Sheets = New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Zone)
                            Sheets.Add()
                            Me.IsEdited = True
                        End If
                    End If

                    '2012 bacnet増設
                Case Midarel.SystemTypes.BACnet
                    Dim unitCount As Integer = 0
                    ' With ZoneCheck the count comes from the units registered in zones; otherwise
                    ' it is the sheet row count. Two conditions must both hold: this count is
                    ' below GetMaxIndoor(Settings), and the row total is below
                    ' GetMaxIndoor(Settings, True).
                    If Me.Settings.BACnetSetting.IndoorCountType = Midarel.IndoorCountTypes.ZoneCheck Then
                        unitCount = Midarel.SFC.Utility.SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetIndoorList())
                    Else
                        unitCount = shtIndoor.MaxRows
                    End If
                    If unitCount < ConstUtility.GetMaxIndoor(Settings) AndAlso Me.shtIndoor.MaxRows < ConstUtility.GetMaxIndoor(Settings, True) Then
                        Dim Sheets As New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Me.Settings.ZoneSetting)
                        Sheets.Add()
                    Else
                        Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                    End If
                    'サーバーがディスプレイ時
                Case Settings.SystemType.DisplaySystemVer2, Settings.SystemType.DisplaySystem, Settings.SystemType.InformationSystem
                    ' The display and information server types use the same row check as the
                    ' default branch.
                    If Me.shtIndoor.MaxRows < ConstUtility.GetMaxIndoor(Settings) Then
                        Dim Sheets As New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Me.Settings.ZoneSetting)
                        Sheets.Add()
                    Else
                        Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                    End If


                Case Else

                    If Me.shtIndoor.MaxRows < ConstUtility.GetMaxIndoor(Settings) Then
                        Dim Sheets As New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Me.Settings.ZoneSetting)
                        Sheets.Add()
                    Else
                        Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                    End If

            End Select

            ' メニュー使用可、不可の制御
            Me.ChangeIndoorMenuEnabled()

        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Cursor.Current = prevCursor
        End Try
    End Sub

    ''' <summary>
    ''' Copies the active indoor row once within the zone selected in the tree. CheckCopy runs first
    ''' and can throw to block the copy, and nothing happens unless the selected node's Tag is a
    ''' ZoneComposite.
    ''' </summary>
    Private Sub tsbIndoorCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbIndoorCopy.Click
        Dim prevCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            If Me.ZoneTreeView.SelectedNode Is Nothing Then
                Return
            Else
                If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite Then
                    Dim Sheets As Sheets.IndoorSheets
                    Dim Zone As Midarel.Entity.ZoneComposite
                    Zone = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
                    Sheets = New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Zone)
                    Sheets.CheckCopy()
                    Sheets.Copy(1)
                    ' Ｗｅｂの時登録番号がコピーされた最下行になるよう再ナンバリングする
                    If Me.Settings.SystemType = Midarel.SystemTypes.CloudWebCarrier OrElse Me.Settings.SystemType = Midarel.SystemTypes.Web Then
                        Sheets.NumberingSerialNo()
                    End If
                    ' メニュー使用可、不可の制御
                    Me.ChangeIndoorMenuEnabled()
                    ' The menus, the tree and the edit flag are refreshed only after a copy
                    ' succeeds.
                    Me.UpdateTreeDisplay()
                    Me.IsEdited = True
                End If
            End If

        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Cursor.Current = prevCursor
        End Try

    End Sub

    ''' <summary>
    ''' Copies the active indoor row several times, asking for the count in UnitCopyDialog. The
    ''' count is bounded by a system-wide maximum (max against the current count cnt) and by a limit
    ''' of 64 units per interface.
    ''' </summary>
    Private Sub tsbIndoorMultiCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbIndoorMultiCopy.Click
        Dim prevCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            If Me.ZoneTreeView.SelectedNode Is Nothing Then
                Return
            Else
                If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite Then

                    Dim max As Integer = 0
                    Dim cnt As Integer = 0
                    Dim checkMsg As String = String.Empty

                    ' Each branch sets max, the current count cnt and checkMsg, which is used in
                    ' the 64-unit error. BACnet chooses cnt the same way as tsbIndoorNew_Click and
                    ' also throws at once when the rows reach GetMaxIndoor(Settings, True).
                    Select Case Me.Settings.SystemType
                        Case Midarel.SystemTypes.IntelligentTouch, Midarel.SystemTypes.SimultaneousCoolingAndHeatingModels       '対応システム

                            max = 512
                            cnt = Me.shtIndoor.MaxRows
                            checkMsg = Me.MessageManager.GetMessage(273) ' "取り込み済みの室内機の台数と\r\n"

                        Case Midarel.SystemTypes.ComlyController, Midarel.SystemTypes.HotWaterSupplyIndoor, Midarel.SystemTypes.HotWaterSupplyOutdoor, Midarel.SystemTypes.GroupBasedModels

                            max = 128
                            cnt = Me.shtIndoor.MaxRows
                            checkMsg = Me.MessageManager.GetMessage(272) ' "登録可能な室内機の台数は\r\n"
                        Case Midarel.SystemTypes.BACnet

                            max = ConstUtility.GetMaxIndoor(Settings)

                            checkMsg = Me.MessageManager.GetMessage(273) ' "取り込み済みの室内機の台数は\r\n"
                            ' BACnetの室内機最大カウントがゾーン単位の場合
                            If Me.Settings.BACnetSetting.IndoorCountType = Midarel.IndoorCountTypes.ZoneCheck Then
                                cnt = Midarel.SFC.Utility.SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetIndoorList)
                            Else
                                cnt = Me.shtIndoor.MaxRows
                            End If
                            If Me.shtIndoor.MaxRows >= ConstUtility.GetMaxIndoor(Settings, True) Then
                                Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                            End If
                        Case Midarel.SystemTypes.SeasideVastConstruction
                            max = ConstUtility.GetMaxIndoor(Settings)
                            cnt = Me.shtIndoor.MaxRows
                            checkMsg = Me.MessageManager.GetMessage(273) ' "取り込み済みの室内機の台数は\r\n"
                        Case Midarel.SystemTypes.RegionalModels
                            max = ConstUtility.GetMaxIndoor(Settings)
                            cnt = Me.shtIndoor.MaxRows
                            checkMsg = Me.MessageManager.GetMessage(272) ' "登録可能な室内機の台数は\r\n"
                        Case Else
                            ''室内機の数が最大(VRF:2048(VPF:1024)以上は室内機は設定できません)
                            max = OutdoorMaxUnit
                            cnt = Me.shtIndoor.MaxRows
                            checkMsg = Me.MessageManager.GetMessage(272) ' "登録可能な室内機の台数は\r\n"
                    End Select

                    Dim Zone As Midarel.Entity.ZoneComposite
                    Dim indoor As Sheets.IndoorSheets
                    ' The cast matches the TypeOf test above, which guards this whole block.
                    Zone = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
                    indoor = New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Zone)

                    ' 室内機の数が最大数に達している場合処理終了
                    If cnt >= max Then
                        Throw New ApplicationException(Me.MessageManager.GetMessage(282))
                    End If

                    '単位制御　地域・Zone・室外機No・機器名位置・・ユニット名称****-***-**-**-**  
                    ' 現在の名称の8桁目が0-9以外の場合、自動ヤンバンを行わないように判定
                    indoor.CheckIncrementStringLength(8)

                    Using dlg As New UnitCopyDialog    ' "室内機No"の文字列を入力させる

                        ' 現在の値をセットする
                        Dim currentRow As Row = Me.shtIndoor.Rows(Me.shtIndoor.ActivePosition.Row)
                        ' The active row's Tag supplies the server and interface number used to
                        ' count the units already on that interface.
                        Dim setting As Midarel.Entity.IndoorSetting = DirectCast(currentRow.Tag, Midarel.Entity.IndoorSetting)

                        ' 現在のグループナンバーのユニット数
                        Dim indoorCount As Integer = SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetindoorListToInterface(setting.Server, setting.InterfaceNo))
                        ' The count is per interface: at 64 units no copy is offered, and message
                        ' 275 is built from checkMsg and 64.
                        If indoorCount >= 64 Then
                            Throw New ApplicationException(Me.MessageManager.GetMessage(275, checkMsg, 64))
                        End If
                        dlg.NowUnitCount = indoorCount

                        ' 現在の台数より上限台数までの差異を上限台数と比較し多い台数を上限とする。
                        Dim maxUnitCount = 64 - indoorCount - (max - cnt)
                        If maxUnitCount < 0 Then
                            maxUnitCount = 0
                        End If
                        ' In effect, MaxUnitCount is the smaller of 64 and indoorCount + (max -
                        ' cnt). Example: 10 units on the interface with max 128 and cnt 100 gives
                        ' 64 - 10 - 28 = 26, so MaxUnitCount is 38. With 50 units the difference
                        ' is -14, which is clamped to 0, so MaxUnitCount is 64.
                        dlg.MaxUnitCount = 64 - maxUnitCount

                        ' ユニットコピー数を確認する

                        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                            Return
                        End If

                        ' 単位には検証しない
                        Dim unitNo As String = Me.shtIndoor(8, Me.shtIndoor.ActivePosition.Row).Text
                        Dim completeMsg As Boolean = True
                        ' copyCnt starts at the requested count and is lowered only if a name
                        ' check fails.
                        Dim copyCnt As Integer = dlg.CopyUnitCount
                        ' 現在の単位の末尾が数字の場合
                        If (Not String.IsNullOrEmpty(unitNo) AndAlso NumberUtils.IsNumeric(unitNo.Substring(unitNo.Length - 1, 1))) Then
                            ' コピー数分確認する
                            For i As Integer = 1 To dlg.CopyUnitCount

                                ' 形式チェックＮＧならば複数コピー中断
                                If indoor.CheckIncrementStringLength(8, unitNo) Then
                                    ' インクリメント
                                    unitNo = PSC.Framework.Util.StringUtils.IncrementString(unitNo)
                                Else
                                    ' Example: 5 copies are requested and the third check fails,
                                    ' so copyCnt becomes 2; two rows are copied and message 231 is
                                    ' raised afterwards.
                                    completeMsg = False
                                    ' NGがでる前までのコピーを行う
                                    copyCnt = i - 1
                                    Exit For
                                End If
                            Next
                        End If
                        ' コピー実行
                        If copyCnt > 0 Then
                            ' The copy happens before the interruption message is thrown, so the
                            ' partial copies remain and the menus and tree are refreshed first.
                            indoor.Copy(copyCnt)    ' シートに１行追加
                            Me.IsEdited = True

                        End If

                        ' メニュー使用可、不可の制御
                        Me.ChangeIndoorMenuEnabled()
                        Me.UpdateTreeDisplay()
                        If Not completeMsg Then
                            ' 中断している旨のメッセージ
                            Throw New ApplicationException(Me.MessageManager.GetMessage(231))
                        End If

                    End Using
                End If
            End If

        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Cursor.Current = prevCursor
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected indoor rows after a confirmation, then renumbers the outdoor sheet's
    ''' model IDs. The confirmation message depends on whether any selected parent unit still has
    ''' child units.
    ''' </summary>
    Private Sub tsbIndoorDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbIndoorDelete.Click
        Dim prevCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            If Me.ZoneTreeView.SelectedNode Is Nothing Then
                Return
            End If

            ' 203 is the default confirmation message; it becomes 280 when a child unit is found.
            Dim header As Integer = 203

            Dim rangeList As Range() = Me.shtIndoor.GetSelectedRows()       '選択されている一連の行

            ' 削除する行の中に親機選択の行があるかを確認する
            Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
            ' A child is any unit in the zone settings whose ParentID equals a selected parent's
            ' ModelID. The search stops at the first match across all selected ranges.
            For Each selectedRange As Range In rangeList
                Dim decide As Boolean = False
                For i As Integer = selectedRange.TopRow To selectedRange.BottomRow
                    Dim currentRow As Row = Me.shtIndoor.Rows(i)
                    ' Each selected row's Tag is cast to IndoorSetting, so every row in the
                    ' selection is expected to carry one.
                    Dim setting As Midarel.Entity.IndoorSetting = DirectCast(currentRow.Tag, Midarel.Entity.IndoorSetting)
                    ' 親機でない場合は次の行
                    If setting.IsParent = False Then
                        Continue For
                    End If

                    ' 子機があれば確認メッセージ変更する
                    For Each ind As Midarel.Entity.IndoorSetting In indoorList
                        ' 削除する機器の行idを親に持つ子機があるか確認
                        If ind.ParentID = setting.ModelID Then
                            header = 280
                            decide = True
                            Exit For
                        End If
                    Next
                Next
                ' 親に子機があることがわかった時点でメッセージを表示する
                If decide Then
                    Exit For
                End If
            Next

            '削除しますか？
            If Me.MessageManager.Show(header, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.OK Then
                Return
            End If

            ' The node's Tag is checked only after the confirmation; if it is not a ZoneComposite,
            ' the confirmed deletion does nothing.
            If TypeOf Me.ZoneTreeView.SelectedNode.Tag Is Midarel.Entity.ZoneComposite Then
                Dim Sheets As Sheets.IndoorSheets
                Dim Zone As Midarel.Entity.ZoneComposite = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
                Sheets = New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Zone)

                ' Removing rows changes the indoor units, so the outdoor sheet's
                ' external-connection ModelIDs are renumbered afterwards.
                Sheets.Remove()

                '室外機シートの外部接続情報:ModelIDの振り直し
                Dim outdoorSheets As Sheets.OutdoorSheets
                outdoorSheets = New Sheets.OutdoorSheets(Me.shtOutdoor, Me.Settings)
                outdoorSheets.NumberingModelID()
                ' メニュー使用可、不可の制御
                Me.ChangeIndoorMenuEnabled()
                Me.UpdateTreeDisplay()

                ' Sets _isChangeControlIndoor together with IsEdited after a deletion; no other
                ' handler here sets it.
                Me._isChangeControlIndoor = True
                Me.IsEdited = True
            End If

        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Cursor.Current = prevCursor
        End Try

    End Sub
#End Region

#End Region

End Class
