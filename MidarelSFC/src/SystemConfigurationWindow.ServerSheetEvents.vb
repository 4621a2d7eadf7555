' Handles tab switches and cell edits on the server-related sheets of the system configuration
' window. Accepted values are written back into the setting objects stored in each row's Tag, and
' dependent sheets are then refreshed. Each ValueChanging handler checks a pending cell change and
' can reject it through e.Cancel, usually after a duplicate check or an OK/Cancel prompt. Where a
' matching ValueChanged handler exists, it stores the accepted value, sets IsEdited and calls
' shared refresh routines such as NumberingInterfaceNo, ChangeInterfaceItem and ChangeChannelItem.
' Settings.SystemType decides which row offsets and propagation steps apply, because each system
' type lays out server and interface-address rows differently.
Imports Midarel.Entity
Imports Midarel.SFC.Sheets
Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "Constants"
    ''' <summary>
    ''' Last interface-address row, 439, that the local system controller types propagate from; the
    ''' lower bound of that band, 430, is written inline in shtInterfaceAddress_ValueChanged.
    ''' </summary>
    Private Const InterfaceAddressEndRowCm As Integer = 445 - 6
    ''' <summary>
    ''' First interface-address row, 144, of the band that trunk system controllers push to the
    ''' outdoor and indoor sheets.
    ''' </summary>
    Private Const TouchScreenDisplayStartRow As Integer = 150 - 6
    ''' <summary>
    ''' Last row, 155, of that band; for trunk system controllers, rows 156 to 205 take the Case
    ''' Else branch, which updates digital I/O addresses instead.
    ''' </summary>
    Private Const RelayInterfaceEndRowTsc As Integer = 161 - 6
#End Region

#Region "インターフェース設定/ｲﾝﾀｰﾌｪｰｽ大ﾀﾌﾞが変更されたときの処理"
    ''' <summary>
    '''インターフェース大ﾀﾌﾞが選択されたときの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tabServer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabServer.SelectedIndexChanged

        ' Remember the caller's cursor so the Finally block can restore it even if refreshing a
        ' sheet throws.
        Dim preCursor As Cursor = Cursor.Current

        Try

            Cursor.Current = Cursors.WaitCursor

            ' Select Case True runs the first branch whose condition holds, so only the newly
            ' selected tab page is refreshed; any other page does nothing.
            Select Case True
                Case tabServer.SelectedTab.Equals(InterfaceAddressTabPage)
                    Try
                        ' BeginOperation and the EndOperation in Finally bracket the caption
                        ' updates, so the sheet is always released even if reading a server fails.
                        shtInterfaceAddress.BeginOperation()
                        ' Only the center system rewrites the row captions here; for other system
                        ' types the address sheet is bracketed but left unchanged.
                        Select Case Settings.SystemType
                            Case SystemTypes.CenterSystem
                                For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                                    Dim server As ServerSetting = DirectCast(Settings.ServerSettings(serverIndex), ServerSetting)
                                    ' Each server owns a block of 24 header rows, and its captions
                                    ' go on the block's first row; for example, server index 2 is
                                    ' labelled on row 48.
                                    shtInterfaceAddress.RowHeaders(0, serverIndex * 24).Caption = server.MasterName
                                    ' A server with no name gets a default caption from the
                                    ' message table, chosen by offsetting 237 by the server
                                    ' number; for example, server No 3 uses message 240.
                                    If String.IsNullOrEmpty(server.Name) Then
                                        shtInterfaceAddress.RowHeaders(1, serverIndex * 24).Caption = Me.MessageManager.GetMessage(237 + server.No)
                                    Else
                                        shtInterfaceAddress.RowHeaders(1, serverIndex * 24).Caption = server.Name
                                    End If
                                Next
                        End Select
                    Finally
                        shtInterfaceAddress.EndOperation()
                    End Try

                ' The two interface-setting sheets are rebuilt every time this tab is shown, so
                ' their names and column headers follow the current server settings and the
                ' selected gateway number.
                Case tabServer.SelectedTab.Equals(InterfaceSettingTabPage)

                    'インターフェース設定 - Digital I/O
                    Dim dioSheets As New DigitalIOSheets(shtInterfaceSettingDio, Settings)
                    dioSheets.SetName() 'シート名設定
                    dioSheets.SetHeader(_selectedGatawayNo) 'シート列見出し設定

                    'インターフェース設定 - Pulse
                    Dim pulseSheets As New PulseSheets(shtInterfaceSettingPulse, Settings)
                    pulseSheets.SetName() 'シート名設定
                    pulseSheets.SetHeader(_selectedGatawayNo) 'シート列見出し設定

            End Select

        Catch ex As Exception

            ' Any failure while refreshing a tab is shown to the user instead of leaving the event
            ' unhandled; the cursor is still restored afterwards.
            ShowException(ex)

        Finally

            Cursor.Current = preCursor

        End Try

    End Sub
#End Region

#Region "＜－＞サーバー設定"
    ''' <summary>
    ''' サーバー設定でセルの内容が変更される時！
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtServerSetting_ValueChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)

        ' The handler does nothing while the sheet's Reentrant flag is False.
        If Not shtServerSetting.Reentrant Then Exit Sub

        Select Case e.Position.Column
            Case ServerSettingColumns.IpAddress
                ' While _isRun is set, address columns are accepted without the duplicate check or
                ' sheet propagation.
                If _isRun Then Return
                '新_複数サーバー機能搭載装置
                Select Case Settings.SystemType
                    ' Trunk system controllers skip the duplicate-address check entirely, so the
                    ' trunk case inside the loop below is never reached from this branch.
                    Case SystemTypes.TrunkSystemController, SystemTypes.TrunkSystemController_Moudle
                        Return
                End Select

                ' The masked input fills unentered positions with underscores, so they are removed
                ' first. A fully blank mask such as "___.___.___.___" becomes "...", and with the
                ' dots also removed it is empty, so an empty address is accepted without checking.
                Dim ipAddress As String = shtServerSetting.ActiveCell.Text.Replace("_", String.Empty)
                If String.IsNullOrEmpty(ipAddress.Replace(".", String.Empty)) Then Exit Sub

                '入力されたIPアドレスが既に同サーバーで設定されている場合、エラー・メッセージを表示し、入力のキャンセルを行う
                For cnt1 As Integer = 0 To Settings.ServerSettings.Count - 1
                    ' Each system type maps sheet rows to server indexes with a different offset,
                    ' and the row being edited must be skipped so an address is not compared with
                    ' its own old value.
                    Select Case Settings.SystemType
                        Case SystemTypes.TrunkSystemController, SystemTypes.TrunkSystemController_Moudle
                            If cnt1 = (e.Position.Row - 9) Then Continue For
                        Case SystemTypes.SmallLocalSystemController, SystemTypes.LargeLocalSystemController, _
                             SystemTypes.LocalSystemControllerClass1, SystemTypes.LocalSystemControllerClass1_Module
                            If cnt1 = (e.Position.Row - ServerDisplayRowCM) Then Continue For
                        Case SystemTypes.CenterSystem
                            If cnt1 = e.Position.Row Then Continue For
                        Case SystemTypes.WirelessAP
                            If cnt1 = e.Position.Row Then Continue For
                        Case SystemTypes.BMS
                            If cnt1 = e.Position.Row Then Continue For
                        Case SystemTypes.XMPTRM
                            If cnt1 = e.Position.Row Then Continue For
                        Case SystemTypes.BACnet, SystemTypes.ChillerRemote, SystemTypes.MultiRemote, SystemTypes.WifiControl
                            ' ServerSheets.SetValue shows server k on row GetStartRowPosition() + k.
                            If cnt1 = e.Position.Row - New ServerSheets(shtServerSetting, Settings).GetStartRowPosition() Then Continue For

                    End Select
                    ' A match with any other server's stored address shows a warning and cancels
                    ' the edit, so the old value stays in the cell.
                    If String.Equals(ipAddress, Settings.ServerSettings(cnt1).IPAddress) Then
                        MessageManager.Show(247, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                    End If
                Next

                ' A cancelled edit must not go on to propagate the rejected address.
                If e.Cancel Then Exit Sub

                'IPアドレス
                Dim sheets As New ServerSheets(shtServerSetting, Settings)
                ' The column's enum name is passed as a string, along with the current IsEdited
                ' flag, so ServerSheets knows which address field changed.
                sheets.SetChangedIpAddress(e, CType(ServerSettingColumns.IpAddress, ServerSettingColumns).ToString, IsEdited) 'インターフェース設定を設定シートへ反映パターン

            ' Subnet mask, gateway and DNS are not checked for duplicates; they are only
            ' propagated, and like the IP address this is skipped while _isRun is set.
            Case ServerSettingColumns.SubnetMask, ServerSettingColumns.DefaultGateway, ServerSettingColumns.Dns
                If _isRun Then Return

                Dim sheets As New ServerSheets(shtServerSetting, Settings)
                sheets.SetChangedIpAddress(e, CType(e.Position.Column, ServerSettingColumns).ToString, IsEdited) 'インターフェース設定を設定シートへ反映パターン
            Case ServerSettingColumns.TcsNetCount, ServerSettingColumns.DigitalIOCount, ServerSettingColumns.PulseCount
                ' Only a decrease needs confirmation. For example, changing a count from 2 to 4
                ' passes silently, but 4 to 2 asks first; pressing Cancel keeps the old count.
                If CType(e.OldValue, Integer) <= CType(e.Value, Integer) Then Exit Sub
                If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> CType(DialogResult.OK, DialogResult) Then
                    e.Cancel = True
                End If

        End Select


    End Sub

    ''' <summary>
    ''' セルの内容が変更された時！
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtServerSetting_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)

        ' The handler does nothing while the sheet's Reentrant flag is False.
        If Not shtServerSetting.Reentrant Then Exit Sub

        IsEdited = True
        ' Each server row carries its ServerSetting in the row Tag, so every case below writes
        ' straight into the shared settings object.
        Dim serverSetting As ServerSetting = DirectCast(shtServerSetting.Rows(e.Position.Row).Tag, ServerSetting)
        Dim visible As Boolean
        Select Case e.Position.Column
            Case ServerSettingColumns.Name
                'サーバー名 
                serverSetting.Name = CStr(shtServerSetting.GetValue(e.Position))
            Case ServerSettingColumns.AddressSettingType
                serverSetting.AddressSettingType = CType(CInt(shtServerSetting.GetValue(e.Position)), SettingMethodType)

                '2016/3/29 #48987 アドレス設定「手動」以外のときに、グレーアウトする対応
                If Me.shtServerSetting.Columns(e.Position.Column).Hidden Then Exit Sub
                ' The four address columns are editable only when the setting method is Manual;
                ' any other method greys all of them out.
                visible = serverSetting.AddressSettingType = SettingMethodType.Manual
                shtServerSetting.Columns.Item(ServerSettingColumns.IpAddress).Enabled = visible
                shtServerSetting.Columns.Item(ServerSettingColumns.SubnetMask).Enabled = visible
                shtServerSetting.Columns.Item(ServerSettingColumns.DefaultGateway).Enabled = visible
                shtServerSetting.Columns.Item(ServerSettingColumns.Dns).Enabled = visible

            Case ServerSettingColumns.IpAddress                   'IPアドレス
                ' Underscores left by the input mask are stripped before storing, matching the
                ' text compared in the ValueChanging duplicate check.
                serverSetting.IPAddress = shtServerSetting.GetText(e.Position).Replace("_", String.Empty)
            Case ServerSettingColumns.SubnetMask                  'サブネットマスク
                serverSetting.SubnetMask = shtServerSetting.GetText(e.Position).Replace("_", String.Empty)
            Case ServerSettingColumns.DefaultGateway              'デフォルトゲートウェイ
                serverSetting.DefaultGateway = shtServerSetting.GetText(e.Position).Replace("_", String.Empty)

            Case ServerSettingColumns.TcsNetCount                    'ネット設定数
                ' Interface numbers are renumbered before the new count is stored, and only then
                ' are visibility and the selection lists rebuilt from the updated count.
                NumberingInterfaceNo()
                serverSetting.TcsNetCount = CInt(shtServerSetting.GetValue(e.Position))
                ChangeInterfaceVisible() '屋内外機設定 地階層マーケット編集可能制御 Start!!
                ChangeInterfaceItem() 'インターフェース選択リスト再設定 Start!!

            Case ServerSettingColumns.DigitalIOCount              'デジタルI/O設定数
                NumberingInterfaceNo()
                serverSetting.DigitalIOCount = CInt(shtServerSetting.GetValue(e.Position))
                ChangeInterfaceVisible()
                ChangeInterfaceItem()
                ChangeChannelItem()
                ChangeInterfaceSheetsVisible()
                ' Only the digital I/O count sets _isChangeControlIndoor.
                _isChangeControlIndoor = True

            Case ServerSettingColumns.PulseCount                  'パルス設定数
                NumberingInterfaceNo()
                serverSetting.PulseCount = CInt(shtServerSetting.GetValue(e.Position))
                ChangeInterfaceVisible()
                ChangeInterfaceItem()
                ChangeChannelItem()
                ChangeInterfaceSheetsVisible()
            ' The proxy text is stored as typed, with no underscore stripping, unlike the masked
            ' address columns.
            Case ServerSettingColumns.Proxy                       'HTTP proxy 設定
                serverSetting.Proxy = shtServerSetting.GetText(e.Position)
            Case ServerSettingColumns.Dns                         'DNS
                serverSetting.Dns = shtServerSetting.GetText(e.Position).Replace("_", String.Empty)

        End Select

    End Sub
#End Region

#Region "IO-Kitの選択値々が変更される時！"
    '   2013,04,17   フラッグ有り！

    ''' <summary>
    ''' IO-Kitの選択値々が変更される時！
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtIOKitSetting_ValueChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
        ' The handler does nothing while the sheet's Reentrant flag is False.
        If Not shtIOKitSetting.Reentrant Then Exit Sub
        Dim serverSetting As ServerSetting = DirectCast(shtServerSetting.Rows(e.Position.Row).Tag, ServerSetting)

        Select Case e.Position.Column
            Case IOKitSettingColumns.ChannelCount

                ' The confirmation prompt is skipped while _isRun is set, so the channel count
                ' change is accepted without asking.
                If Not Me._isRun Then         'システム設定ビヘイビア履歴No87対応!!

                    ' Pressing anything other than OK cancels the edit and keeps the previous
                    ' channel count.
                    If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> CType(DialogResult.OK, DialogResult) Then
                        e.Cancel = True
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' IO-Kitの選択値々が更新された時！
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtIOKitSetting_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)
        ' The handler does nothing while the sheet's Reentrant flag is False.
        If Not shtIOKitSetting.Reentrant Then Exit Sub
        IsEdited = True

        Dim ioKitInterface As IOKitInterface
        ' The row Tag holds the IOKitInterface, so the selected channel count type is written
        ' directly into the settings object.
        ioKitInterface = DirectCast(shtIOKitSetting.Rows(e.Position.Row).Tag, IOKitInterface)

        Dim channelCountType As Integer
        Select Case e.Position.Column
            Case IOKitSettingColumns.ChannelCount
                channelCountType = CInt(shtIOKitSetting.GetValue(e.Position))
                ioKitInterface.ChannelCountType = CType(channelCountType, IOKitChannelCountTypes)
                ' A hidden row still stores the new value, but the outdoor and indoor selection
                ' lists are not rebuilt for it.
                If shtIOKitSetting.Rows(e.Position.Row).Hidden Then Exit Sub
                '屋内外機設定 地階層マーケット編集可能制御 Start!!
                ChangeInterfaceVisible()
                ChangeInterfaceItem()
                ChangeChannelItem()
        End Select

    End Sub
#End Region

#Region "インターフェース番号がベースとなる機器アドレス"

    ''' <summary>
    ''' インターフェース番号を基にして、機器アドレスへ反映するパターン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtInterfaceAddress_ValueChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)

        ' Zero is accepted without a duplicate check, so several rows may hold 0 at once.
        Dim newValue As Integer = CInt(e.Value)
        If newValue = 0 Then Exit Sub

        Dim sheets As New AddressSheets(shtInterfaceAddress, Settings)
        ' Any other address already used by another row is rejected with a warning, and the cell
        ' keeps its old value.
        If sheets.CheckSameAddress(e.Position.Row, newValue) Then
            MessageManager.Show(224, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' インターフェース番号を基にして、機器アドレスへ反映するパターン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtInterfaceAddress_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)

        Try
            ' Only rows whose Tag is a RelayInterface are processed; other rows return before
            ' IsEdited is set, so editing them does not mark the window as changed.
            If Not TypeOf shtInterfaceAddress.Rows(e.Position.Row).Tag Is RelayInterface Then Exit Sub

            IsEdited = True
            Dim interfaceAddress As RelayInterface
            Dim preInterFaceNo As Integer
            interfaceAddress = DirectCast(shtInterfaceAddress.Rows(e.Position.Row).Tag, RelayInterface)
            Select Case e.Position.Column
                Case InterfaceAddressColumns.InterfaceNo
                    ' The old interface number is saved before overwriting it, so the outdoor and
                    ' indoor sheets can later replace references to the old number with the new
                    ' one.
                    preInterFaceNo = interfaceAddress.InterfaceNo
                    interfaceAddress.InterfaceNo = CType(shtInterfaceAddress.GetValue(e.Position), Integer)

                    ' A hidden row keeps the stored number, but no renumbering or sheet refresh is
                    ' done for it.
                    If shtInterfaceAddress.Rows(e.Position.Row).Hidden Then Exit Sub

                    ' Renumbering is skipped while _isRun is set, though the interface-setting
                    ' sheet names and headers below are still refreshed.
                    If Not _isRun Then
                        NumberingInterfaceNo()
                    End If



                    'インターフェース設定 - Digital I/O
                    Dim dioSheets As New DigitalIOSheets(shtInterfaceSettingDio, Settings)
                    dioSheets.SetName() 'シート名設定
                    dioSheets.SetHeader(_selectedGatawayNo) 'シート列見出し設定

                    'インターフェース設定 - Pulse
                    Dim pulseSheets As New PulseSheets(shtInterfaceSettingPulse, Settings)
                    pulseSheets.SetName() 'シート名設定
                    pulseSheets.SetHeader(_selectedGatawayNo) 'シート列見出し設定

                    ' While _isRun is set the edit stops here, after the header refresh, without
                    ' pushing the change into the outdoor, indoor or channel settings.
                    If _isRun Then Return

                    Select Case Settings.SystemType

                        Case SystemTypes.TrunkSystemController, SystemTypes.TrunkSystemController_Moudle  '新_複数サーバー機能搭載装置,
                            ' Trunk system controllers only propagate rows 144 to 205; rows
                            ' outside that range change the address alone.
                            If e.Position.Row < TouchScreenDisplayStartRow OrElse e.Position.Row >= 206 Then Exit Select
                            Select Case e.Position.Row
                                    '屋外機設定
                                Case TouchScreenDisplayStartRow To RelayInterfaceEndRowTsc
                                    'タッチスクリーンは、複数サーバーの為、イチイチ反映!!
                                    Dim outdoorSheets As New OutdoorSheets(shtOutdoor, Settings)
                                    ' Outdoor and indoor sheets both swap the old interface number
                                    ' for the new one before their selection lists are rebuilt, so
                                    ' current selections stay pointed at the renamed interface.
                                    outdoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                    'タッチパネル複数サーバー対策
                                    Dim indoorSheets As New IndoorSheets(shtIndoor, Settings, Nothing)
                                    indoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                    '屋内外機のインターフェイス選択値設定!!
                                    ChangeInterfaceItem()
                                Case Else
                                    ' Rows after the outdoor band carry digital I/O addresses, so
                                    ' the indoor sheet takes the new relay address and the channel
                                    ' lists are rebuilt.
                                    Dim indoorSheets As New IndoorSheets(shtIndoor, Settings, Nothing)
                                    indoorSheets.ChangeDioAddress(interfaceAddress)
                                    'デジタルI/O系インターフェイス設定値に反映!!  
                                    ChangeChannelItem()
                            End Select

                        Case SystemTypes.SmallLocalSystemController, SystemTypes.LargeLocalSystemController, SystemTypes.LocalSystemControllerClass1, SystemTypes.LocalSystemControllerClass1_Module  'ローカル型装置
                            ' Local system controller types react only to rows 430 to 439, and
                            ' every row in that range just rebuilds the channel lists.
                            If e.Position.Row < 430 OrElse e.Position.Row > InterfaceAddressEndRowCm Then Exit Select
                            '屋内外・警報機設定
                            Select Case e.Position.Row
                                Case Else
                                    'デジタルI/O系インターフェイス設定値に反映!!  
                                    ChangeChannelItem()
                            End Select

                        Case SystemTypes.CenterSystem   'セントラル制御装置
                            ' Rows are split into groups of 16. For example, row 37 gives group 2
                            ' and sub-row 5. When IntegrationServer is not Disabled the group is
                            ' lowered by one, so row 37 maps to group 1.
                            Dim indoorGroupNo As Integer = e.Position.Row \ 16
                            If Settings.SystemSetting.IntegrationServer <> Permissions.Disabled Then
                                indoorGroupNo -= 1
                            End If
                            Dim subNo As Integer = e.Position.Row Mod 16
                            Select Case subNo
                                ' Sub-rows 8 to 11 clear the door-lock and fire-alarm channels of
                                ' every indoor unit in the group. Channels belong to groups of 32,
                                ' so with group 2, channel 70 (70 \ 32 = 2) is reset to 0.
                                Case 8, 9, 10, 11 'ドアロック、火災報知
                                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                                        If indoorSetting.DoorLockChannel \ 32 = indoorGroupNo Then indoorSetting.DoorLockChannel = 0
                                        If indoorSetting.FireAlarmChannel \ 32 = indoorGroupNo Then indoorSetting.FireAlarmChannel = 0
                                    Next indoorSetting
                                    'デジタルI/O系インターフェイス設定値に反映!!  
                                    ChangeChannelItem()
                                ' Sub-rows 12 to 15 clear the power meter channels in the same
                                ' group on every outdoor and indoor unit, so no unit keeps a
                                ' channel whose address changed.
                                Case 12, 13, 14, 15 'Power Meter
                                    For Each outdoorSetting As OutdoorSetting In Settings.OutdoorSettings
                                        If outdoorSetting.PowerMeterChannel \ 32 = indoorGroupNo Then outdoorSetting.PowerMeterChannel = 0
                                    Next outdoorSetting
                                    For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                                        If indoorSetting.PowerMeterChannel \ 32 = indoorGroupNo Then indoorSetting.PowerMeterChannel = 0
                                    Next indoorSetting
                                    'デジタルI/O系インターフェイス設定値に反映!!  
                                    ChangeChannelItem()
                                ' Sub-rows 0 to 7 only rebuild the interface selection lists; no
                                ' channel is cleared.
                                Case Else
                                    '屋内外・警報機のインターフェイス選択リストに反映!!  
                                    ChangeInterfaceItem()
                            End Select

                            '2015/5/9 リレーインターフェイス設定追加
                        Case SystemTypes.WirelessAP        '無線アクセスポイント
                            ' For ServerTypes.WirelessAP_2, rows are counted from 206 and split
                            ' into blocks of OutdoorMaxMultiCopySecretMode rows. The remainder is
                            ' the category that picks the update. For other server types the fixed
                            ' groups of 16 below are used.
                            If Settings.ServerType = ServerTypes.WirelessAP_2 Then
                                '若干グンニャリのため、若干変わった、新_無線アクセスポイント!!
                                '#46168 上記のフレーズに新_無線アクセスポイントを除外 2016/02/17
                                Dim preViousPosition_Row As Integer = e.Position.Row - 206
                                Dim serverNo As Integer = preViousPosition_Row \ OutdoorMaxMultiCopySecretMode
                                Dim categoryId As Integer = preViousPosition_Row Mod OutdoorMaxMultiCopySecretMode
                                'カテゴリID 
                                '0-3  屋外機情報関連
                                '4-7  ゾーン関連情報機器アドレス表示
                                '8-11 ゾーン関連警報機器アドレス表示
                                '12-19 ゾーン関連空白
                                '20-23 ゾーン関連電力量計表示
                                '24-27 空白
                                Select Case categoryId
                                    ' Categories 0 to 11 swap the interface number on the outdoor
                                    ' and indoor sheets; categories 20 to 23 only rebuild channel
                                    ' lists, and all other categories change nothing else.
                                    Case 0 To 11
                                        '屋外機のインターフェイス選択リストに反映!!  
                                        Dim outdoorSheets As New OutdoorSheets(shtOutdoor, Settings)
                                        outdoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                        'タッチパネル複数サーバー対策
                                        Dim indoorSheets As New IndoorSheets(shtIndoor, Settings, Nothing)
                                        indoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                        '屋内外機のインターフェイス選択値設定!!
                                        ChangeInterfaceItem()
                                    Case 20 To 23      'ゾーン周りの減が伴わない状態!!
                                        'デジタルI/O系インターフェイス設定値に反映!!  
                                        ChangeChannelItem()
                                End Select
                            Else
                                ' Without WirelessAP_2, rows are grouped by 16: sub-rows 0 to 7
                                ' swap interface numbers, sub-rows 8 to 11 rebuild channel lists,
                                ' and sub-rows 12 to 15 are ignored.
                                Dim groupNo As Integer = e.Position.Row \ 16
                                Dim subNo As Integer = e.Position.Row Mod 16
                                Select Case subNo
                                    Case 0, 1, 2, 3, 4, 5, 6, 7
                                        '屋外機のインターフェイス選択リストに反映!!  
                                        Dim outdoorSheets As New OutdoorSheets(shtOutdoor, Settings)
                                        outdoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                        'タッチパネル複数サーバー対策
                                        Dim indoorSheets As New IndoorSheets(shtIndoor, Settings, Nothing)
                                        indoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                        '屋内外機のインターフェイス選択値設定!!
                                        ChangeInterfaceItem()
                                    Case 8, 9, 10, 11
                                        'デジタルI/O系インターフェイス設定値に反映!!  
                                        ChangeChannelItem()
                                End Select
                            End If
                            ' Every wireless access point edit that reaches this point sets
                            ' _isChangeControlIndoor, whichever branch ran above.
                            _isChangeControlIndoor = True
                        Case SystemTypes.BMS
                            ' BMS uses the same 206-based blocks as WirelessAP_2, but only
                            ' categories 0 to 11 cause any update.
                            Dim preViousPosition_Row As Integer = e.Position.Row - 206
                            Dim serverNo As Integer = preViousPosition_Row \ OutdoorMaxMultiCopySecretMode
                            Dim categoryId As Integer = preViousPosition_Row Mod OutdoorMaxMultiCopySecretMode
                            'カテゴリID 
                            '0-3  屋外機情報関連
                            '4-7  ゾーン関連情報機器アドレス表示
                            '8-11 ゾーン関連警報機器アドレス表示
                            '12-19 ゾーン関連空白
                            '20-23 ゾーン関連電力量計表示
                            '24-27 空白
                            Select Case categoryId
                                Case 0 To 11
                                    '屋外機のインターフェイス選択リストに反映!!  
                                    Dim outdoorSheets As New OutdoorSheets(shtOutdoor, Settings)
                                    outdoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                    'タッチパネル複数サーバー対策
                                    Dim indoorSheets As New IndoorSheets(shtIndoor, Settings, Nothing)
                                    indoorSheets.ChangeInterfaceValue(preInterFaceNo, interfaceAddress.InterfaceNo)
                                    '屋内外機のインターフェイス選択値設定!!
                                    ChangeInterfaceItem()
                            End Select


                    End Select

            End Select
        Catch ex As Exception
            ' Any failure during propagation is shown to the user, and the relay's new InterfaceNo
            ' stays stored.
            ShowException(ex)
        End Try
    End Sub
#End Region

#Region "I/Oアドレス設定のセルの内容が変更される時!"
    ''' <summary>
    ''' セルの内容が変更された時！
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtInterfaceSettingDio_ValueChanging(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)

        Try
            ' A cell with no previous value is accepted unchecked, because the old function is
            ' needed for the checks below.
            If Not shtInterfaceSettingDio.Reentrant OrElse e.OldValue Is Nothing Then Exit Sub

            Select Case e.Position.Column
                Case 0 'シーケンス名称
                    Dim oldIOPoint As IOFunctions = CType(e.OldValue, IOFunctions)
                    Dim newIOPoint As IOFunctions = CType(e.Value, IOFunctions)

                    Dim dioSheets As New DigitalIOSheets(shtInterfaceSettingDio, Settings)
                    ' Column 0 holds the IO function. On a row whose header contains "OUT",
                    ' choosing FaultInputOutput while a fault signal output already exists asks
                    ' for confirmation, and Cancel rejects the change.
                    If shtInterfaceSettingDio.RowHeaders(1, e.Position.Row).Caption.IndexOf("OUT", StringComparison.OrdinalIgnoreCase) > 0 AndAlso newIOPoint = IOFunctions.FaultInputOutput Then
                        If dioSheets.CheckFaultSignalOutput() Then
                            '出力設定の時は複数の故障発信もあり得る
                            If MessageManager.Show(270, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> CType(DialogResult.OK, DialogResult) Then
                                e.Cancel = True
                            End If
                        End If
                    Else
                        ' Otherwise, on a row whose header contains "IN", replacing any function
                        ' except Reserve asks first if CheckUsedIoFunction reports the old
                        ' function as used.
                        If shtInterfaceSettingDio.RowHeaders(1, e.Position.Row).Caption.IndexOf("IN", StringComparison.OrdinalIgnoreCase) > 0 AndAlso oldIOPoint <> IOFunctions.Reserve Then
                            If dioSheets.CheckUsedIoFunction(e.Position.Row, oldIOPoint) Then
                                If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> CType(DialogResult.OK, DialogResult) Then
                                    e.Cancel = True
                                End If
                            End If
                        End If
                    End If


                    ' Once an edit is cancelled, the NewControlSwitch checks below are skipped so
                    ' the user is not prompted twice.
                    If e.Cancel Then Exit Select

                    If shtInterfaceSettingDio.RowHeaders(1, e.Position.Row).Caption.IndexOf("OUT", StringComparison.OrdinalIgnoreCase) > 0 Then
                        ' On output rows, moving away from NewControlSwitch asks first if
                        ' CheckUsedIoFunction reports it used for this row.
                        If oldIOPoint = IOFunctions.NewControlSwitch Then

                            '新切り替え選択前が「新切り替え運転」ならば、他で使用されているか確認する
                            If dioSheets.CheckUsedIoFunction(e.Position.Row, IOFunctions.NewControlSwitch) Then
                                If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> CType(DialogResult.OK, DialogResult) Then
                                    e.Cancel = True
                                End If
                            End If

                        ElseIf newIOPoint = IOFunctions.NewControlSwitch Then '新切り替え選択後が「新切り替え運転」

                            '「2:自己点検」に設定されているか確認する
                            If dioSheets.CheckCombineExternalDevice(e.Position.Row) Then
                                ' Moving to NewControlSwitch asks first if
                                ' CheckCombineExternalDevice reports a combined external device on
                                ' this row; Cancel keeps the old function.
                                If MessageManager.Show(201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> CType(DialogResult.OK, DialogResult) Then
                                    e.Cancel = True
                                End If
                            End If

                        End If
                    End If
            End Select

        Catch ex As Exception
            ' A failure while checking is shown to the user, and the edit is not cancelled unless
            ' e.Cancel was already set.
            ShowException(ex)

        End Try

    End Sub
#End Region


End Class
