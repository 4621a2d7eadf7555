' Validates the window's settings, saves them to a settings file, and writes output files to a
' chosen folder or USB drive. Output and OutputToUsb follow the same order. First the user picks a
' destination. Then CheckAndRenumber re-sorts the indoor sheet, runs the checks for the current
' system type and assigns unit and power-meter numbers. SaveFile(path) then saves the settings,
' and only after that is anything written out. Each check reports a failure by selecting the
' offending tab, zone or sheet cell and throwing an ApplicationException whose text comes from
' MessageManager; declining the cross-zone confirmation throws OperationCanceledException instead.
' SaveFile(path) copies sheet contents into Settings, writes them, updates history and sets
' FilePath, which keys the history lookups.
Imports System.IO
Imports Midarel.SFC.Checker
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "チェックの上書き"

    ''' <summary>
    ''' チェック【系統間複数リモコン】
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckMultiRemoteIndoorSettings()
        '================================================================================
        '本体数チェック
        '================================================================================
        Dim indoorListCount As Integer = Me.Settings.ZoneSetting.GetIndoorList.Count
        ' The configured indoor unit count must equal the number of indoor units placed in zones.
        ' Too few and too many each raise their own message, and both focus the same cell of the
        ' system sheet.
        If Me.Settings.SystemSetting.IndoorUnitCount < indoorListCount Then
            Me.SetSheetFocus(0, 6, Me.shtSystem)
            Throw New ApplicationException(MessageManager.GetMessage(220))
        End If
        If Me.Settings.SystemSetting.IndoorUnitCount > indoorListCount Then
            Me.SetSheetFocus(0, 6, Me.shtSystem)
            Throw New ApplicationException(MessageManager.GetMessage(221))
        End If

        '最大台数から１つマスタの最大台数を求める
        Dim serverSetting As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(1)
        ' Only the server setting at index 1 is checked against the limit from GetMaxIndoor, and
        ' the limit depends on the whole Settings object.
        Dim maxIndoor As Integer = ConstUtility.GetMaxIndoor(Me.Settings)

        'マスタに含まれる本体台数
        If Me.Settings.ZoneSetting.GetIndoorListToServer(serverSetting.No).Count > maxIndoor Then
            tabSetting.SelectTab(IndoorTabPage)
            Throw New ApplicationException(MessageManager.GetMessage(249, maxIndoor, serverSetting.MasterName))
        End If

        'コントローラごと
        For i As Integer = 0 To serverSetting.TcsNetCount - 1

            'TCSNetごと
            Dim tcsNetInterface As Midarel.Entity.RelayInterface = serverSetting.TcsNetInterface(i)

            'インターフェスに含まれる本体台数
            If Me.Settings.ZoneSetting.GetindoorListToInterface(serverSetting.No, tcsNetInterface.InterfaceNo).Count > 64 Then
                ' Reached when one TCS-Net interface of that server holds more than 64 indoor
                ' units. For example, 65 units on interface 2 fail here, and the message names the
                ' master and interface 2.
                tabSetting.SelectTab(IndoorTabPage)
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(250), serverSetting.MasterName, tcsNetInterface.InterfaceNo))
            End If
        Next

        '================================================================================
        '確認フラグ
        '================================================================================
        Dim isHudConfirmed As Boolean = False
        ' isHudConfirmed records that some family spans zones. isHudShown keeps the confirmation
        ' dialog to one showing across all zones, even though isHudConfirmed stays set for the
        ' remaining zones.
        Dim isHudShown As Boolean = False


        'ゾーン毎並び順で
        For Each zone As Midarel.Entity.ZoneComposite In Me.Settings.ZoneSetting.GetZoneList

            'ゾーン名の最終チェック
            If Midarel.SFC.Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, zone.Name, Me.Settings.SystemType) Then
                ' The zone is selected before throwing so that the indoor sheet shows the zone
                ' whose name failed the exclusion-character test.
                Me.SetZoneFocus(zone)
                tabSetting.SelectTab(IndoorTabPage)
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(213), zone.Name))
            End If

            ' indoorList holds this zone's units, and its index i is the sheet row used for
            ' focusing. indoorListAll spans every zone, so the clash checks below also catch units
            ' in other zones.
            Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = zone.GetIndoorList(False)
            Dim indoorListAll As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList

            '本体毎でループ
            For i As Integer = 0 To indoorList.Count - 1
                Dim indoor As Midarel.Entity.IndoorSetting = indoorList(i)

                '親設定からNo、Interface、LineAddress
                If indoor.InterfaceNo = 0 Then
                    ' Required fields are interface number, line address, model number, model name
                    ' and unit name. The focused column matches the header whose caption goes into
                    ' the message, and i + 1 gives the 1-based row shown to the user.
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(1, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(1).Caption, i + 1))
                End If
                If indoor.LineAddress = 0 Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(3, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(3).Caption, i + 1))
                End If
                If indoor.ModelNo = 0 Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(4, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(4).Caption, i + 1))
                End If
                If String.IsNullOrEmpty(indoor.ModelName) Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(7, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(7).Caption, i + 1))
                End If
                ' Model and unit names must also avoid the characters in
                ' SystemDefault.ExclusionString, as judged for the current system type.
                If Midarel.SFC.Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, indoor.ModelName, Me.Settings.SystemType) Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(7, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(208, shtIndoor.ColumnHeaders(7).Caption))
                End If
                If String.IsNullOrEmpty(indoor.UnitName) Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(8, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(8).Caption, i + 1))
                End If
                If Midarel.SFC.Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, indoor.UnitName, Me.Settings.SystemType) Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(8, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(208, shtIndoor.ColumnHeaders(8).Caption))
                End If

                '追加リモコンの制限を満たしているかチェック
                If indoor.IsMulti Then
                    '追加リモコンからつながる親機のチェック
                    Dim parentOutdoor As Midarel.Entity.OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                    ' An additional remote (IsMulti) must resolve to a connected outdoor unit
                    ' through OutdoorSettings; otherwise message 219 is raised.
                    If (parentOutdoor Is Nothing) Then
                        SetZoneFocus(zone)
                        Me.SetSheetFocus(1, i, shtIndoor)
                        Throw New ApplicationException(MessageManager.GetMessage(219))
                    End If

                    '追加有り指定についての補正が出来る場所が先にあるため、ここに至ることはないが念のためチェック
                    Dim parentCapa As Midarel.Entity.IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(Convert.ToInt32(indoor.ModelType), indoor.CapacityNo)
                    ' UnitType is tested as bit flags: the indoor capacity's UnitType must contain
                    ' every bit of the outdoor unit's UnitType. For example, capacity 3 (011)
                    ' against outdoor 2 (010) gives 3 And 2 = 2 and passes, while capacity 1
                    ' against outdoor 2 gives 0 and fails. The test is skipped when no capacity
                    ' entry is found.
                    If parentCapa IsNot Nothing AndAlso (parentCapa.UnitType And parentOutdoor.UnitType) <> parentOutdoor.UnitType Then
                        SetZoneFocus(zone)
                        Me.SetSheetFocus(7, i, shtIndoor)
                        Dim indoorModel As Midarel.Entity.IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(Convert.ToInt32(indoor.ModelType))
                        Dim outdoorModel As Midarel.Entity.OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(Convert.ToInt32(parentOutdoor.UnitType))
                        ' When no model entry exists for a type, the message falls back to the raw
                        ' unit type or model type number instead of a name.
                        Throw New ApplicationException(MessageManager.GetMessage(241, _
                            If(outdoorModel IsNot Nothing, _
                            outdoorModel.Name, _
                            parentOutdoor.UnitType.ToString()), _
                            parentOutdoor.ModelName, _
                            If(indoorModel IsNot Nothing, _
                            indoorModel.Name, _
                            indoor.ModelType.ToString()), _
                            indoor.ModelName))

                    End If
                End If

                ' This capacity lookup applies to every unit, not only additional remotes, and a
                ' missing entry is error 284.
                Dim ic As Midarel.Entity.IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)

                If ic Is Nothing Then
                    SetZoneFocus(zone)
                    Me.SetSheetFocus(7, i, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(284))
                End If

                ' groupCount starts at 1 for the unit itself. Each other unit whose ParentID
                ' equals this parent's ModelID adds one, and the total is compared with
                ' GetMaxFamily after the inner loop.
                Dim groupCount As Integer = 1
                '全本体に対して
                For Each checkIndoor As Midarel.Entity.IndoorSetting In indoorListAll

                    '自分自身の場合
                    If checkIndoor Is indoor Then
                        Continue For
                    End If

                    'OptionSettingのチェック
                    '同じコントローラーで中央アドレスが設定されていて同じ値を持っている場合
                    If Me.Settings.OptionSetting.CentralAddresCheck = True Then
                        ' With the central-address option on, two parent units on the same server
                        ' and interface may not share a central address. A value of 0 on either
                        ' side is not compared.
                        If ((indoor.Server = checkIndoor.Server) AndAlso _
                            (indoor.InterfaceNo = checkIndoor.InterfaceNo) AndAlso _
                            (indoor.IsParent = True) AndAlso _
                            (checkIndoor.IsParent = True) AndAlso _
                            (indoor.CentralAddress > 0) AndAlso _
                            (checkIndoor.CentralAddress > 0) AndAlso _
                            (indoor.CentralAddress = checkIndoor.CentralAddress)) Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(2, i, shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(278))
                        End If
                    End If

                    '自分の所属先と同じ場合
                    If ((indoor.Server = checkIndoor.Server) AndAlso _
                        (indoor.InterfaceNo = checkIndoor.InterfaceNo) AndAlso _
                        (indoor.LineAddress = checkIndoor.LineAddress)) Then

                        '同じ本体能力同士の場合

                        If (indoor.ModelNo = checkIndoor.ModelNo) Then
                            ' Units on the same server, interface and line address clash in two
                            ' cases: when they share a ModelNo (message 235), or when one is an
                            ' additional remote and the other has a custom capacity (message 281).
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(4, i, shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(235))
                            '追加リモコンと非正規な本体能力設定の組み合わせはエラー
                        ElseIf (indoor.IsMulti AndAlso checkIndoor.IsCustom) OrElse _
                               (indoor.IsCustom AndAlso checkIndoor.IsMulti) Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(1, i, shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(281))
                        End If

                    End If

                    'マスタ単位カウント
                    If indoor.IsParent AndAlso _
                       indoor.ModelID = checkIndoor.ParentID Then
                        groupCount += 1
                    End If

                    'ゾーンをまたいで設定されている場合のメッセージ出力が既に確定していない場合
                    If isHudConfirmed = False Then
                        ' A family is taken as spanning zones when the family count from
                        ' GetFamilyGroup differs from the count from GetFamilyGroupAll.
                        Dim zoneList As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetFamilyGroup(checkIndoor)
                        Dim zonelistAll As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetFamilyGroupAll(checkIndoor)
                        'ゾーンをまたいで設定されている場合
                        If zoneList.Count <> zonelistAll.Count Then
                            ' Once a spanning family is found, the two family lookups are skipped
                            ' for all later units and zones.
                            isHudConfirmed = True
                        End If
                    End If
                Next

                ' For example, with a limit of 16, a parent with 16 linked units gives groupCount
                ' 17 and fails here.
                If groupCount > ConstUtility.GetMaxFamily Then
                    SetZoneFocus(zone)
                    SetSheetFocus(6, i, shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(246))
                End If

            Next

            '正常にループし、ゾーンをまたいでごとの確定していればダイヤログを出す
            If isHudConfirmed = True AndAlso isHudShown = False Then
                ' The dialog is shown after the first zone whose units all pass, provided a
                ' spanning family was found in it or in an earlier zone. Anything but OK aborts
                ' the whole operation with OperationCanceledException, which callers can tell
                ' apart from a validation error.
                isHudShown = True
                'ゾーンをまたいだユニットが設定されています。よろしいですか？

                If MessageManager.Show(279, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.OK Then
                    Throw New System.OperationCanceledException()
                End If
            End If

            'LocalSerialNoのチェック
            For i As Integer = 0 To indoorList.Count - 1
                Dim indoor1 As Midarel.Entity.IndoorSetting = indoorList(i)
                ' A LocalSerialNo of 0 is treated as unset and skipped. Only parent-to-parent
                ' pairs are compared here, and Equals rather than reference identity decides
                ' whether two entries are the same unit.
                If indoor1.LocalSerialNo <> 0 Then
                    For Each indoor2 As Midarel.Entity.IndoorSetting In indoorListAll
                        If Not indoor1.Equals(indoor2) AndAlso indoor2.LocalSerialNo <> 0 Then
                            If indoor1.IsParent Then
                                If Not indoor2.IsParent Then
                                    Continue For
                                End If
                                If indoor1.LocalSerialNo = indoor2.LocalSerialNo Then
                                    SetZoneFocus(zone)
                                    SetSheetFocus(19, i, shtIndoor)
                                    Throw New ApplicationException(MessageManager.GetMessage(294))
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            'CheckAndRenumberのUI関連の呼び出し分
            Dim indoorSheet As Midarel.SFC.Sheets.IndoorSheets = New IndoorSheets(Me.shtIndoor, Me.Settings, Nothing)
            ' Missing serial numbers are filled in through IndoorSheets after the pass above, so
            ' numbers assigned here are covered only by the following loop.
            indoorSheet.NumberingSerialNoMissing()

            '本体の連続状況チェック
            For index As Integer = 0 To indoorList.Count - 1
                ' This pass compares the renumbered values. Parent pairs on the same server,
                ' interface and line with equal LocalSerialNo give message 294. Any other parent
                ' pair with an equal LocalSerialNo gives 290, so that test also catches pairs on
                ' different lines or interfaces.
                Dim indoor1 As Midarel.Entity.IndoorSetting = indoorList(index)

                '全本体に対して
                For Each indoor2 As Midarel.Entity.IndoorSetting In indoorListAll

                    '自分自身の場合
                    If indoor1 Is indoor2 Then
                        Continue For
                    End If

                    '自分の所属先と同じ場合
                    If ((indoor1.Server = indoor2.Server) AndAlso _
                        (indoor1.InterfaceNo = indoor2.InterfaceNo) AndAlso _
                        (indoor1.LineAddress = indoor2.LineAddress) AndAlso _
                        (indoor1.IsParent = True) AndAlso _
                        (indoor2.IsParent = True) AndAlso _
                        (indoor1.LocalSerialNo = indoor2.LocalSerialNo)) Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(19, index, shtIndoor)
                        Throw New ApplicationException(MessageManager.GetMessage(294))
                    End If
                    If indoor1.IsParent AndAlso indoor2.IsParent Then
                        If indoor1.LocalSerialNo = indoor2.LocalSerialNo Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(19, index, shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(290))
                        End If
                    End If

                Next
            Next

        Next

    End Sub

#End Region

#Region " Wifiの上書きチェック "
    ''' <summary>
    ''' Wifiコントロールの入力チェックを実行します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckWifiControl()

        'システムのチェック
        Dim systemChecker As New SystemChecker(Me.shtSystem, Me.Settings)
        ' The checkers run in a fixed order: system, server, outdoor, indoor, then zone name. An
        ' exception from one stops the later ones, so the first failing sheet is the one reported.
        systemChecker.InputCheck()
        'サーバマスタのチェック
        Dim serverChecker As New ServerChecker(Me.shtServerSetting, Me.Settings)
        serverChecker.InputCheck()
        '室外の入力チェック
        Dim outdoorChecker As New OutdoorChecker(Me.shtOutdoor, Me.Settings, Parameter.EquipmentEntity)
        outdoorChecker.InputCheck()
        '本体データのチェック
        Dim indoorChecker As New IndoorChecker(Me.shtIndoor, Me.Settings, Parameter.EquipmentEntity)
        indoorChecker.InputCheck()
        'ゾーン名のチェック
        Dim zoneNameChecker As New ZoneNameChecker(Me.shtZoneNameSetting, Me.Settings, Me.cmbZoneName)
        zoneNameChecker.InputCheck()

    End Sub
#End Region

#Region " ゾーン名管理の上書き "

    ''' <summary>
    ''' ゾーン名の入力チェックを行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckZoneNameSetting(ByVal zoneNames As Midarel.Entity.ZoneNameCollection, ByVal zoneType As ZoneNameItems)

        ' Each entry must have a name, contain no excluded characters, carry a nonzero
        ' MonthlyReportTenantNo when the list is the tenant list, and have a No unique within the
        ' collection. Before throwing, the combo box is switched to zoneType so the sheet shows
        ' the failing list.
        For i As Integer = 0 To zoneNames.Count - 1

            Dim setting As Midarel.Entity.ZoneNameEntity = zoneNames(i)
            If String.IsNullOrEmpty(setting.Name) Then
                Me.cmbZoneName.SelectedIndex = zoneType
                SetSheetFocus(1, i, Me.shtZoneNameSetting)
                Throw New ApplicationException(MessageManager.GetMessage(214, shtZoneNameSetting.ColumnHeaders(1).Caption, i + 1))
            End If
            If Midarel.SFC.Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, setting.Name, Me.Settings.SystemType) Then
                Me.cmbZoneName.SelectedIndex = zoneType
                SetSheetFocus(1, i, Me.shtZoneNameSetting)
                ' The label is built as "<combo text> <corner caption><row>". For example, combo
                ' text A, corner caption B and i = 2 give "A B3".
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(208), String.Format("{0} {1}{2}", cmbZoneName.Text, Me.shtZoneNameSetting.CornerHeaders(0, 0).Caption, i + 1)))
            End If
            If zoneType = ZoneNameItems.Tenant AndAlso setting.MonthlyReportTenantNo = 0 Then
                Me.cmbZoneName.SelectedIndex = zoneType
                SetSheetFocus(3, i, Me.shtZoneNameSetting)
                Throw New ApplicationException(MessageManager.GetMessage(295))
            End If

            '重複チェック
            For Each checkSetting As Midarel.Entity.ZoneNameEntity In zoneNames
                If setting Is checkSetting Then
                    Continue For
                End If
                ' Each pair is compared from both sides, so a duplicate No is reported at
                ' whichever of the two rows comes first in the collection.
                If setting.No = checkSetting.No Then
                    Me.cmbZoneName.SelectedIndex = zoneType
                    SetSheetFocus(1, i, Me.shtZoneNameSetting)
                    Throw New ApplicationException(MessageManager.GetMessage(296))
                End If
            Next
        Next

    End Sub

#End Region

    ''' <summary>
    ''' ファイル出力を行います。
    ''' </summary>
    ''' <remarks> </remarks>
    Private Sub Output()

        'フォルダ選択ダイアログのタイトル

        Using fbDialog As New FolderBrowserDialog
            fbDialog.Description = MessageManager.GetMessage(903)

            ' The history entry for the current FilePath supplies the starting folder. If its
            ' directory is empty or no longer exists, the application folder is offered instead.
            Dim historyEntity As Midarel.SFC.Entity.HistoryEntity = Parameter.ProjectEntity.HistoryCollection.GetFileHistory(FilePath)

            '履歴のフォルダが存在しない場合、インストールフォルダを選択する

            If Not String.IsNullOrEmpty(Path.GetDirectoryName(historyEntity.FilePath)) AndAlso Directory.Exists(Path.GetDirectoryName(historyEntity.FilePath)) Then
                fbDialog.SelectedPath = Path.GetDirectoryName(historyEntity.FilePath)
            Else
                fbDialog.SelectedPath = PSC.Framework.Util.AppUtils.GetAppPath()
            End If

            'フォルダ選択ダイアログを表示

            If Not fbDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Return

            ' Checks and renumbering run only after a folder is chosen and before saving, so a
            ' failing check leaves the file unsaved and writes no output.
            CheckAndRenumber()

            '最新保存する
            SaveFile(FilePath)

            ' The previous cursor is kept so the Finally block can restore it even when output
            ' throws.
            Dim customCursor As Cursor = Cursor.Current

            Try
                Cursor.Current = Cursors.WaitCursor

                '設定ファイルを出力
                Dim fileManagerFactory As New Midarel.SFC.Manager.FileManagerFactory

                ' The factory picks the concrete file manager from SystemDefault, Settings and the
                ' equipment data; the version entity and secret-mode flag must be set on it before
                ' OutputFiles is called.
                Dim fileManager As Midarel.SFC.Manager.AbstractFileManager = _
                    fileManagerFactory.GetFileManager(Me.SystemDefault, Me.Settings, Me.Parameter.EquipmentEntity)

                Dim outputVersion As New Midarel.SFC.Entity.OutputVersionEntity
                outputVersion.FilePath = Me.FilePath
                outputVersion.SystemName = SettingUtility.GetSystemName(Me.Settings.SystemType, Me.MessageManager)

                fileManager.OutputVersion = outputVersion
                fileManager.IsSecretMode = Me.IsSecretMode

                fileManager.OutputFiles(fbDialog.SelectedPath)

                ' The folder is recorded in history only after OutputFiles returns without an
                ' exception.
                Parameter.ProjectEntity.HistoryCollection.AddFolderHistory(FilePath, fbDialog.SelectedPath)

                'Manager層でControlSettingを行うと処理速度の低下が著しいため
                'ここでControlSettingを行う。
                Dim manager As New Midarel.SFC.Manager.ParameterManager
                ' Parameter is written here rather than in the manager layer.
                manager.Write(Me.Parameter)

            Finally
                Cursor.Current = customCursor

            End Try

        End Using


        'サーバーにアップロードする
        Using dlg As New CheckDialog
            ' After a successful output, the user is offered an upload. The toolbar upload handler
            ' is invoked with Nothing arguments only when the dialog reports IsExecute.
            dlg.Text = Me.Text
            dlg.NotificationMessage = Me.MessageManager.GetMessage(3)
            dlg.ProcessMessage = MessageManager.GetMessage(601)

            dlg.ShowDialog(Me)

            If dlg.IsExecute = True Then
                Me.tsbUpload_Click(Nothing, Nothing)
            End If
        End Using

    End Sub


    ''' <summary>
    ''' 設定ファイルをUSBメモリへ出力します。
    ''' </summary>
    ''' <remarks> </remarks>
    Private Sub OutputToUsb(ByVal usbOutputType As UsbOutputTypes)

        'ドライブ選択ダイアログのタイトル
        Using driveSelected As New DriveSelectDialog

            Dim title As String

            ' The dialog title comes from the menu item that matches the output type, with "&"
            ' mnemonic markers removed; for example, "&USB Output" becomes "USB Output".
            If usbOutputType = UsbOutputTypes.Usually Then
                title = Me.FileUsbOutputToolStripMenuItem.Text
            Else
                title = Me.FileAllFileOutputToolStripMenuItem.Text
            End If
            driveSelected.DialogTitle = title.Replace("&", "")

            ' If the user cancels or no drive path is chosen, the method returns before any check,
            ' save or output.
            If driveSelected.ShowDialog(Me) <> Windows.Forms.DialogResult.OK OrElse String.IsNullOrEmpty(driveSelected.SelectDrivePath) Then
                Return
            End If

            CheckAndRenumber()

            '最新保存する
            Me.SaveFile(Me.FilePath)

            Dim customCursor As Cursor = Cursor.Current

            Try
                Cursor.Current = Cursors.WaitCursor

                'USBメモリへ出力する
                Dim usbDataManager As New Midarel.SFC.Manager.BnifUsbDataManager(Me.Settings, Me.Parameter.EquipmentEntity)
                ' usbOutputType is passed through unchanged, so the same selection that picked the
                ' dialog title also governs what is written to the drive.
                usbDataManager.OutputUploadFiles(driveSelected.SelectDrivePath, usbOutputType)

            Finally
                Cursor.Current = customCursor

            End Try

        End Using

        '正常終了メッセージを表示します。
        ShowMessage(3, MessageBoxIcon.Information)

    End Sub

    ''' <summary>番号の整頓と入力チェックを行います。</summary>
    ''' <remarks></remarks>
    Private Sub CheckAndRenumber()
        '番号を整頓する
        Me.shtIndoor.SortKey = -1
        ' Clearing SortKey and then calling the No-header click handler directly re-sorts the
        ' indoor sheet by number before the checks read row positions.
        Me.shtIndoor_NoHeaderClick(Me.shtIndoor, Nothing)

        'システム種別ごとのチェックと番号設定
        Select Case Me.Settings.SystemType
            ' Web types assign both outdoor unit numbers and local serial numbers through
            ' ZoneSetting. Most other listed types use SetOutdoorUnitNo, and chiller types assign
            ' neither. A type not listed runs no check, but every type reaches
            ' SetPowerMeterSerialNo.
            Case SystemTypes.WebBased, SystemTypes.Web
                Me.CheckWebBased()
                Me.Settings.ZoneSetting.SetOutdoorUnitNo(Me.Settings.OutdoorSettings, Me.Parameter.EquipmentEntity)
                Me.Settings.ZoneSetting.SetOutdoorLocalSerialNo(Me.Settings.OutdoorSettings, Me.Parameter.EquipmentEntity)

            Case SystemTypes.EcoSolution,
                SystemTypes.EcoRj, SystemTypes.MultiLocal, SystemTypes.DualLocal
                'Touchscreenのチェック
                Me.CheckTouchScreen()
                Me.SetOutdoorUnitNo()

            Case SystemTypes.Weather,
                SystemTypes.Aircon,
                SystemTypes.Elev,
                SystemTypes.Luna, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                Me.CheckCompliant()
                Me.SetOutdoorUnitNo()

            Case SystemTypes.BACnet
                'BACnet 固有の制限事項をチェック
                Me.CheckBACnet()
                Me.SetOutdoorUnitNo()

            Case SystemTypes.Chiller, SystemTypes.ChillerRemote
                'チラーリモコンのチェック
                Me.CheckChillerRemote()

            Case SystemTypes.MultiRemote
                '系統間複数リモコンのチェック
                Me.CheckMultiRemote()
                Me.SetOutdoorUnitNo()

            Case SystemTypes.WifiControl
                'Wifiコントロールのチェック
                Me.CheckWifiControl()
                Me.SetOutdoorUnitNo()

        End Select
        'パワーメータ関連の番号を設定する
        Me.SetPowerMeterSerialNo()

    End Sub

    ''' <summary>
    ''' 設定ファイルを上書き保存します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckSaveFile() As Boolean

        ' Without a FilePath, the Save As dialog is used. Otherwise message 226 with the file name
        ' asks before overwriting. The result is False when the user cancels either prompt.
        Dim result As Boolean = False

        If String.IsNullOrEmpty(Me.FilePath) Then

            result = Me.SaveFile()

        Else
            If MessageBox.Show(MessageManager.GetMessage(226, Me.FileName), Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                result = SaveFile(Me.FilePath)
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' 設定ファイルの保存を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SaveFile() As Boolean

        Using dlg As New SaveFileDialog

            ' The filter is built from message 5 and a pattern of the form "*.<ext>", where the
            ' extension comes from SystemDefault.FileExtension.
            dlg.Filter = String.Format(MessageManager.GetMessage(5), String.Format("*.{0}", SystemDefault.FileExtension))
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                Return Me.SaveFile(dlg.FileName)

            End If

        End Using

        Return False

    End Function


    ''' <summary>
    ''' ファイルを保存します
    ''' </summary>
    ''' <param name="saveFilePath"></param>
    ''' <remarks></remarks>
    Private Function SaveFile(ByVal saveFilePath As String) As Boolean

        'コントロールからDataPropetyへの値の設定を行う

        ChangeControlIndoorSheets()

        ' Sheet values are pushed into Settings first so that the written file includes edits
        ' still held in the indoor sheet.
        Dim manager As New Midarel.SFC.Manager.SettingManager
        manager.Write(saveFilePath, Me.Settings)

        '履歴を更新する
        Parameter.ProjectEntity.HistoryCollection.AddFileHistory(saveFilePath, Me.Settings)
        ' FilePath and IsEdited change only after Write and the history update return, so an
        ' exception while writing leaves them as they were.
        Me.FilePath = saveFilePath
        Me.IsEdited = False

        Return True

    End Function

End Class
