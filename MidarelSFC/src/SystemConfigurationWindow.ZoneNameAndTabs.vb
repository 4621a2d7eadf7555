' Handles the zone-name sheet's toolbar actions (multi-copy, delete, insert, renumber, move up and
' down, tenant auto-fill), guards and refreshes tab switches, and checks values being changed on
' the system sheet. Each zone-name handler builds a fresh ZoneNameSheets over shtZoneNameSetting,
' Settings and the combo's selected index cast to ZoneNameItems, runs one operation, refreshes
' menus or items, and marks the window edited. The shared _isRun flag is raised while the Other
' tab refills its sheet, and several value-changing rows return early while it is set.
' ApplicationException goes to ShowApplicationException, any other exception to ShowException, and
' most handlers restore the saved cursor in Finally.
Option Strict On
Option Explicit On
Option Infer Off

Imports Midarel.SFC.Sheets
Imports Midarel.Entity
Imports PSC.Framework.Common
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.SFC.Manager
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.UI.Forms
Imports pscFramework.UI.Forms.Control

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "ゾーン名設定"

    ''' <summary>
    ''' ゾーン名複数コピー イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub tsbZoneNameMultiCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneNameMultiCopy.Click
        ' The cursor is saved before anything changes so that Finally restores it on every exit,
        ' including the early Return when the dialog is cancelled and the exception thrown after a
        ' partial copy.
        Dim oldCursor As Cursor = Cursor.Current
        Try
            ' Using disposes the dialog on every exit path, including the Return and the thrown
            ' exception.
            Using dialog As New UnitCopyDialog

                ' 選択項目のインデックスを求める
                Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

                ' The combo's SelectedIndex is cast straight to ZoneNameItems, so the combo's item
                ' order has to match the enum's order.
                Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)
                ' Runs before the dialog opens, so if it raises an ApplicationException the dialog
                ' never shows and the Catch below displays the message.
                baseSheet.CheckMaxZoneName(cmbZoneName.Text)  ' MAX制限オーバーをダイアログで表示する為のコード

                ' MaxRows is every row the sheet currently has, not just rows holding a name.
                dialog.NowUnitCount = shtZoneNameSetting.MaxRows

                ' 最大数を求める
                dialog.MaxUnitCount = baseSheet.GetMaxZoneName

                ' 自動インクリメントチェック
                baseSheet.CheckIncrementStringLength(1)

                ' コピー数を設定するダイアログを表示する
                If (dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK) Then
                    Return
                End If

                ' The source name is column 1 of the active row, and copies are derived from it.
                Dim value As String = shtZoneNameSetting(1, shtZoneNameSetting.ActivePosition.Row).Text

                ' result records whether every requested copy passed the length check, and
                ' endCopyUnitCount starts at the requested count and is lowered to the number that
                ' fit.
                Dim result As Boolean = True
                Dim endCopyUnitCount As Integer = dialog.CopyUnitCount

                ' With an empty source name no increment or length check runs, so endCopyUnitCount
                ' keeps the full requested count and that many copies are made.
                If Not String.IsNullOrEmpty(value) Then

                    ' Each pass increments from the previous result, so names chain: copy 1 comes
                    ' from the source, copy 2 from copy 1, and so on. Example: 5 copies requested
                    ' and the third incremented name fails the check, so endCopyUnitCount becomes
                    ' 2, two copies are made, and the error is raised afterwards.
                    For i As Integer = 1 To dialog.CopyUnitCount

                        ' The names built here are only used for the length check; Copy below
                        ' receives just the count, and ZoneNameSheets produces the names itself.
                        value = baseSheet.GetIncrementZoneName(value)

                        If Not baseSheet.CheckStringLength(1, value) Then
                            result = False
                            endCopyUnitCount = CInt(i - 1)

                            Exit For
                        End If
                    Next
                End If

                ' Stays at zero when the very first incremented name already fails, so nothing is
                ' copied and IsEdited is left unchanged, but the error is still raised below.
                If endCopyUnitCount > 0 Then
                    Cursor.Current = Cursors.WaitCursor
                    baseSheet.Copy(endCopyUnitCount)
                    IsEdited = True
                End If

                ' Menus and zone-name items are refreshed whether or not anything was copied.
                ChangeZoneMenuEnabled()
                ChangeZoneNameItem()

                ' Raised only after the partial copy and the refresh, so copies that did fit stay
                ' on the sheet and the message comes through the ApplicationException Catch.
                If result = False Then
                    Throw New ApplicationException(MessageManager.GetMessage(231))
                End If

            End Using
        Catch ex As ApplicationException
            ' Messages from the sheet's own checks arrive as ApplicationException and are shown
            ' apart from unexpected errors.
            ShowApplicationException(ex)
        Catch ex As System.Exception
            ShowException(ex)
        Finally
            ' Runs after both Catch blocks, so the wait cursor never outlives the handler.
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' ゾーン名削除イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub tsbZoneNameDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneNameDelete.Click
        Dim oldCursor As Cursor = Cursor.Current
        Try
            ' 選択されていない場合は何もしない
            If shtZoneNameSetting.GetSelectedRows.Length < 1 Then
                Return
            End If

            ' The wait cursor is set before the confirmation prompt, and if the prompt is
            ' cancelled the Return still passes through Finally, which restores it.
            Cursor.Current = Cursors.WaitCursor

            '確認メッセージを表示
            If MessageManager.Show(286, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                Return
            End If

            ' 選択項目を求める
            Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

            ' シートクラスを生成
            Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)

            ' Remove takes no arguments, so the rows it removes are decided inside ZoneNameSheets
            ' from the sheet it wraps.
            baseSheet.Remove()

            ChangeZoneMenuEnabled()
            ChangeZoneNameItem()
            ' Delete and renumber also refresh the tree display, which insert and copy do not.
            UpdateTreeDisplay()

            ' Set only after every refresh succeeds, so an exception in any refresh leaves
            ' IsEdited unset even though rows were already removed.
            IsEdited = True
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' ゾーン名挿入イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub tsbZoneNameInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneNameInsert.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try
            ' 選択項目を求める
            Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

            ' シートクラスを生成
            Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)
            ' The limit check comes before the wait cursor and before Insert, so an exception here
            ' leaves the sheet untouched.
            baseSheet.CheckMaxZoneName(cmbZoneName.Text)  ' MAX制限オーバーをダイアログで表示する為のコード

            Cursor.Current = Cursors.WaitCursor

            ' 挿入処理
            baseSheet.Insert()

            ' Insert has no confirmation prompt and no selection check, unlike delete.
            ChangeZoneMenuEnabled()
            ChangeZoneNameItem()

            ' 編集状態とする
            IsEdited = True
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' ゾーン名再ナンバリング イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub tsbZoneNameNumbering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneNameNumbering.Click
        Dim oldCursor As Cursor = Cursor.Current
        Try
            '確認メッセージを表示
            If MessageManager.Show(285, MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) <> DialogResult.OK Then
                Return
            End If

            ' 選択項目のインデックスを求める
            Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

            Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)

            Cursor.Current = Cursors.WaitCursor

            ' The returned Dictionary(Of Integer, Integer) goes, together with the selected item
            ' kind, to the ChangeZoneNameItem overload rather than the parameterless refresh the
            ' other handlers use.
            Dim newNumbers As Dictionary(Of Integer, Integer) = baseSheet.AgainAllNumberingNo()

            ChangeZoneNameItem(selectedContent, newNumbers)
            UpdateTreeDisplay()

            ' 編集状態とする
            IsEdited = True
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

#End Region

#Region "モニタリングゾーン名設定"

    ''' <summary>
    ''' 上へ移動ボタン押下イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub ZoneNameUpToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoneNameUpToolStripButton.Click
        Dim oldCursor As Cursor = Cursor.Current
        Try
            ' Only a row whose Tag holds a ZoneNameEntity can move; on any other active row the
            ' handler returns with no change and IsEdited untouched.
            If Not (TypeOf (shtZoneNameSetting.Rows(shtZoneNameSetting.ActivePosition.Row).Tag) Is ZoneNameEntity) Then
                Return
            End If

            ' 選択項目のインデックスを求める
            Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

            Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)

            Cursor.Current = Cursors.WaitCursor

            ' No menu or item refresh follows, unlike insert and delete.
            baseSheet.Up()

            ' 編集状態とする
            IsEdited = True
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' 下へ移動ボタン押下イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub ZoneNameDownToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoneNameDownToolStripButton.Click
        Dim oldCursor As Cursor = Cursor.Current
        Try
            ' Same guard as moving up: the active row's Tag must hold a ZoneNameEntity, or nothing
            ' happens.
            If Not (TypeOf (shtZoneNameSetting.Rows(shtZoneNameSetting.ActivePosition.Row).Tag) Is ZoneNameEntity) Then
                Return
            End If

            ' 選択項目のインデックスを求める
            Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

            Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)

            Cursor.Current = Cursors.WaitCursor

            ' Down takes no arguments, so the row it moves is chosen inside ZoneNameSheets.
            baseSheet.Down()

            ' 編集状態とする
            IsEdited = True
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

#End Region

#Region "テナント自動設定"

    ''' <summary>
    ''' This handler neither changes the cursor nor has a Finally block.
    ''' </summary>
    Private Sub ZoneNameSetTenantToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoneNameSetTenantToolStripButton.Click
        Try
            ' Returns only when there are no monthly-report tenants while tenant names exist; with
            ' both lists empty it carries on. Example: 0 monthly-report tenants and 3 tenant names
            ' returns, 0 and 0 goes on to the prompt.
            If Settings.ZoneNameSetting.MonthlyReportTenants.Count <= 0 AndAlso _
                Settings.ZoneNameSetting.TenantNames.Count <> 0 Then
                Return
            End If

            '確認メッセージを表示
            If MessageManager.Show(242, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                Return
            End If

            ' 最大名称文字数を超えていないか調べる
            Dim zoneColumn As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor = CType(shtZoneNameSetting.Columns(1).Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)

            For Each item As ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants

                ' Length is counted in UTF-8 bytes, not characters, so a name of 10 kana
                ' characters counts as 30 because each takes 3 bytes.
                Dim length As Integer = System.Text.Encoding.UTF8.GetByteCount(item.Name)

                ' A MaxLength of zero or less skips the check, and the first name over the limit
                ' throws, so no tenant names are set at all.
                If zoneColumn.MaxLength > 0 AndAlso zoneColumn.MaxLength < length Then
                    Throw New ApplicationException(MessageManager.GetMessage(231))
                End If
            Next

            ' 選択項目のインデックスを求める
            Dim selectedContent As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

            Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, selectedContent)

            ' Reached only after every monthly-report tenant name has passed the length check.
            baseSheet.SetAutoTenantName()

            ' Only the menus are refreshed here; the zone-name items are not.
            ChangeZoneMenuEnabled()

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "タブ"

    ''' <summary>
    ''' タブ選択イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している ControlCancelEventArgs オブジェクト</param>
    Private Sub tabSetting_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabSetting.Selecting
        Try
            ' A Static local keeps its value across calls and starts at SystemTabPage; it picks
            ' which sheets are checked for input errors.
            Static lastTabPage As TabPage = SystemTabPage

            Dim sheets As New List(Of SettingSheet)

            ' タブごとのシート一覧を求める
            Select Case True

                Case lastTabPage.Equals(SystemTabPage)
                    sheets.Add(shtSystem)
                Case lastTabPage.Equals(ServerTabPage)
                    Select Case True
                        ' The server-settings subtab checks two sheets and the interface-settings
                        ' subtab checks three; the others check one.
                        Case tabServer.SelectedTab.Equals(ServerSettingTabPage)
                            sheets.Add(shtServerSetting)
                            sheets.Add(shtIOKitSetting)

                        Case tabServer.SelectedTab.Equals(InterfaceAddressTabPage)
                            sheets.Add(shtInterfaceAddress)

                        Case tabServer.SelectedTab.Equals(InterfaceSettingTabPage)
                            sheets.Add(shtInterfaceSettingDio)
                            sheets.Add(shtInterfaceSettingPulse)
                            sheets.Add(BuiltInIoChannelSheet)
                    End Select
                Case lastTabPage.Equals(OutdoorTabPage)
                    sheets.Add(shtOutdoor)
                Case lastTabPage.Equals(ZoneTabPage)
                    sheets.Add(shtZoneNameSetting)
                Case lastTabPage.Equals(IndoorTabPage)
                    sheets.Add(shtIndoor)
                Case lastTabPage.Equals(OtherTabPage)
                    sheets.Add(shtCustom)
                Case lastTabPage.Equals(DemandTabPage)
                    Select Case True
                        Case DemandTabControl.SelectedTab.Equals(DemandIndoorTabPage)
                            sheets.Add(DemandIndoorSheet)
                        Case DemandTabControl.SelectedTab.Equals(DemandOutdoorTabPage)
                            sheets.Add(DemandOutdoorSheet)
                    End Select
                Case lastTabPage.Equals(ControlCommunicationTabPage)
                    Select Case True
                        Case ControlCommunicationTabControl.SelectedTab.Equals(ControlLinkTabPage)
                            sheets.Add(ControlLinkSheet)
                        Case ControlCommunicationTabControl.SelectedTab.Equals(ControlObjectTabPage)
                            sheets.Add(ControlObjectSheet)
                        Case ControlCommunicationTabControl.SelectedTab.Equals(ControlPriorityTabPage)
                            sheets.Add(ControlPrioritySheet)
                        Case ControlCommunicationTabControl.SelectedTab.Equals(ControlPartnerTabPage)
                            sheets.Add(ControlPartnerSheet)
                    End Select
                Case lastTabPage.Equals(ControlIndoorTabPage)
                    Select Case True
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlDemandTabPage)
                            sheets.Add(ControlDemandSheet)
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlFireAlarmTabPage)
                            sheets.Add(ControlFireAlarmSheet)
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlPowerOutageTabPage)
                            sheets.Add(ControlPowerOutageSheet)
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlSecurityTabPage)
                            sheets.Add(ControlSecuritySheet)
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlPrivatePowerGenerationTabPage)
                            sheets.Add(ControlPrivatePowerGenerationSheet)
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlGeneralTabPage)
                            sheets.Add(ControlGeneralSheet)
                        Case ControlIndoorTabControl.SelectedTab.Equals(ControlModeTabPage)
                            sheets.Add(ControlModeSheet)
                    End Select
            End Select

            ' 入力エラーが表示されているシートを調べる
            For Each sheet As SettingSheet In sheets
                ' Any one sheet showing error text cancels the move, and later sheets cannot clear
                ' the cancel.
                If sheet.HasErrorText Then
                    e.Cancel = True
                End If
            Next

            ' 移動失敗時は、現在のページに戻っている為
            ' 移動成功時のみ、移動前のページを保持するように変更
            If Not e.Cancel Then
                lastTabPage = tabSetting.SelectedTab
            End If

        Catch ex As Exception
            ' On an exception e.Cancel keeps whatever was set before it, and lastTabPage is not
            ' updated.
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' タブ選択変更イベント
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している EventArgs オブジェクト</param>
    Private Sub tabSetting_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSetting.SelectedIndexChanged
        Dim oldCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor

            ' 項目メニューを設定
            ChangeMenuItemVisible()

            ' Only the newly shown page is refreshed; the System page's branch is empty, so
            ' nothing is done for it.
            Select Case True
                Case tabSetting.SelectedTab.Equals(SystemTabPage)

                Case tabSetting.SelectedTab.Equals(ServerTabPage)

                    ChangeInterfaceSheetsVisible()

                    ' Calls the inner server tab's own handler directly so its subtab is refreshed
                    ' as if its selection had changed.
                    tabServer_SelectedIndexChanged(tabServer, New System.EventArgs)

                Case tabSetting.SelectedTab.Equals(OutdoorTabPage)

                    ChangeOutdoorMenuEnabled()

                Case tabSetting.SelectedTab.Equals(ZoneTabPage)

                    ChangeZoneMenuEnabled()

                    ' The zone page is refilled from Settings by SetValue every time it is shown.
                    Dim baseSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, CType(cmbZoneName.SelectedIndex, ZoneNameItems))

                    ' 値設定
                    baseSheet.SetValue()
                Case tabSetting.SelectedTab.Equals(IndoorTabPage)
                    ' 屋内単位
                    ChangeOutdoorItem()

                    ' IUC情報設定の場合はスキップ
                    If Settings.SystemType <> SystemTypes.IncreasedUnitControl Then
                        ChangeIndoorMenuEnabled()
                    End If

                    ' The indoor page refreshes zone-name items whatever the system type, after
                    ' the outdoor items.
                    ChangeZoneNameItem()
                Case tabSetting.SelectedTab.Equals(OtherTabPage)
                    ' その他
                    _isRun = True
                    Dim customSheet As New CustomSheets(shtCustom, Settings, Parameter.EquipmentEntity)

                    ' シートに値を設定する
                    customSheet.SetValue()
                    _isRun = False
                Case tabSetting.SelectedTab.Equals(DemandTabPage)
                    ' The demand page's refresh is done entirely by ChangeDemandSheet.
                    ChangeDemandSheet()
                Case tabSetting.SelectedTab.Equals(ControlCommunicationTabPage)

                    Dim sheet As ControlObjectSheets = New ControlObjectSheets(ControlObjectSheet, Settings)

                    ' 制御信号通信-シート設定

                    sheet.ChangeObjectHidden(IsSecretMode)
                Case tabSetting.SelectedTab.Equals(ControlIndoorTabPage)
                    ' The control indoor page's refresh is done entirely by
                    ' ChangeControlIndoorSheets.
                    ChangeControlIndoorSheets()
            End Select
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

#End Region

#Region "値変更イベント"

    ''' <summary>
    ''' シート上で値が変更されようとしている際に発生する
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントデータを格納している ValueChangingEventArgs オブジェクト</param>
    Private Sub shtSystem_ValueChanging(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
        ' The row index picks which setting is being changed, and setting e.Cancel rejects the new
        ' value.
        Select Case e.Position.Row
            Case (0)
                ' 接点分岐
                ' nullの場合抜ける
                If e.Value Is Nothing Then
                    Return
                End If
                If String.IsNullOrEmpty(e.Value.ToString) Then
                    Return
                End If
                ' A value of spaces only, such as "   ", is not empty but trims to empty, so
                ' message 238 is shown with the row's header caption and the change is cancelled;
                ' an empty string is accepted.
                If String.IsNullOrEmpty(e.Value.ToString.Trim()) Then
                    ShowMessage(238, MessageBoxIcon.Exclamation, shtSystem.RowHeaders(e.Position.Row).Caption)
                    e.Cancel = True
                End If
            Case (2)
                ' アクセス権限設定
                ' nullの場合抜ける
                If e.Value Is Nothing Then
                    Return
                End If
                ' Only IncreasedUnitControl is checked. Example with IndoorMaxUnitToServer 50,
                ' IndoorUnitCount 120 and GatewayCount 2: a non-Monitoring choice prompts since
                ' 120 > 50, and Monitoring prompts since 120 > 2 × 50 = 100.
                If Settings.SystemType = SystemTypes.IncreasedUnitControl Then
                    Dim selectServerType As Permissions = CType(e.Value, Permissions)

                    ' 台数オーバーの場合はメッセージ表示
                    If selectServerType <> Permissions.Monitoring AndAlso _
                        Settings.SystemSetting.IndoorUnitCount > IndoorMaxUnitToServer Then
                        ' 操作可能の場合
                        If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                            e.Cancel = True
                        End If
                    ElseIf selectServerType = Permissions.Monitoring AndAlso _
                        Settings.SystemSetting.IndoorUnitCount > Settings.SystemSetting.GatewayCount * IndoorMaxUnitToServer Then
                        ' 監視専用の場合
                        If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                            e.Cancel = True
                        End If
                    End If

                End If
            Case (3)
                ' ゲートウェイ台数設定
                ' nullの場合抜ける
                If e.Value Is Nothing Then
                    Return
                End If
                ' 前の値の方が現在の値より小さい場合は処理を抜ける
                If CInt(e.OldValue) <= CInt(e.Value) Then
                    Return
                End If
                If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                    e.Cancel = True
                End If
            Case (4)
                ' Skipped while _isRun is set, so a programmatic fill triggers no prompt and no
                ' reset.
                If _isRun Then
                    Return
                End If
                ' Dio/Pulse
                Select Case Settings.SystemType
                    ' A Monitoring value passes silently; any other value needs confirmation. On
                    ' OK, IOInterface is replaced with the one from a new ControllerBuildInSetting
                    ' for the system type, and the DIO sheet is refilled for the selected server,
                    ' all before the new value is committed.
                    Case CType(1, SystemTypes), SystemTypes.CentralController
                        If (DirectCast(e.Value, Permissions) = Permissions.Monitoring) Then
                            Return
                        End If
                        If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                            e.Cancel = True
                            Return
                        End If

                        Dim buildInSetting As New ControllerBuildInSetting(Settings.SystemType)
                        Settings.ControllerBuildInSetting.IOInterface = buildInSetting.IOInterface

                        Dim digitalSheet As New DigitalIOSheets(shtInterfaceSettingDio, Settings)

                        ' シートに値を設定する
                        digitalSheet.SetValue(cmbServer.SelectedIndex)

                End Select
            Case (25)
                If _isRun Then
                    Return
                End If
                ' ゾーン名接続行
                If Settings.SystemType = SystemTypes.CentralController AndAlso _
                    Settings.ServerType = ServerTypes.TypeA Then
                    ' Only CentralController with TypeA is checked, and when CheckZoneName returns
                    ' True no prompt is shown.
                    Dim defineManager As New DefineManager

                    If defineManager.CheckZoneName(Settings) Then
                        Return
                    End If

                    If MessageManager.Show(300, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                        e.Cancel = True
                    End If

                End If
            Case (27)
                If _isRun Then
                    Return
                End If
                ' ゾーン名接続行
                Select Case Settings.SystemType
                    ' Same zone-name confirmation as the row above, applied for these two
                    ' system-type values.
                    Case CType(12, SystemTypes), CType(13, SystemTypes)
                        ' ゾーン名削除確認処理
                        Dim defineManager As New DefineManager

                        If defineManager.CheckZoneName(Settings) Then
                            Return
                        End If

                        If MessageManager.Show(300, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                            e.Cancel = True
                        End If
                End Select

            Case 58, 59

                If _isRun Then
                    Return
                End If

                ' 秘密モードの場合、処理を行わない
                If IsSecretMode Then
                    Return
                End If

                ' The range check is left to SystemSheets, which receives the whole event args.
                Dim sheet As New SystemSheets(shtSystem, Settings)
                sheet.CheckInputRange(e)

            ' The constant OutdoorMaxSerialNoBac is used here as a row index.
            Case OutdoorMaxSerialNoBac

                If _isRun Then
                    Return
                End If

                '秘密モードの場合、処理を行わない
                If IsSecretMode Then
                    Return
                End If
                ' Only a change from Auto to Manual prompts; Manual to Auto, Auto to Auto, or a
                ' missing old or new value passes silently.
                If e.Value IsNot Nothing Then
                    If e.OldValue Is Nothing Then
                        Return
                    End If
                    ' 台設定モード「自動」の時、「手動」への変更を制御する
                    If DirectCast(e.OldValue, SettingModeType) <> SettingModeType.Auto Then
                        Return
                    End If
                    If DirectCast(e.Value, SettingModeType) <> SettingModeType.Manual Then
                        Return
                    End If
                    '警告メッセージを表示
                    If MessageManager.Show(2004, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                        e.Cancel = True
                    End If
                End If

        End Select

    End Sub

#End Region

End Class
