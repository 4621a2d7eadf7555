' Validates the compliant-side configuration held in Settings and the grids that edit it. Checks
' run in a fixed order: system, server and address sheets; the server's name and network fields;
' pulse channels and digital inputs; outdoor units; indoor unit totals; each zone's indoor units;
' zone names; level names. On the first failure the code moves focus to the offending cell, zone
' or tab and throws an ApplicationException whose text comes from MessageManager, so later checks
' never run. Some steps renumber data along the way (power meter numbers and missing communication
' management numbers). These steps take effect only if every earlier check has passed.
Option Strict On
Option Explicit On

Imports PSC.Framework.Windows.Forms
Imports Midarel.Entity
Imports Midarel.SFC.IO
Imports Midarel.SFC.Translator
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility
Imports PSC.Framework.UI.Forms.ElTabelle
Imports PSC.Framework.Resources
Imports Midarel
Imports Midarel.SFC.OpcTag

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow


#Region " インタフェース設定チェック "

    ''' <summary>
    ''' Returns normally only if every check passes. Validation failures throw ApplicationException
    ''' after focus has been moved. Cancelling the parent/child confirmation throws
    ''' OperationCanceledException instead, so callers must handle both exception types.
    ''' </summary>
    Private Sub CheckCompliant()

        Dim systemSheets As SystemSheets
        Dim outdoorSheet As OutdoorSheets
        Dim serverSetting As ServerSetting
        Dim serverSheet As ServerSheets
        Dim addressSheet As AddressSheets
        Dim errMsg As String

        ' システムシート
        systemSheets = New SystemSheets(Me.shtSystem, Settings)
        ' The system sheet's own check runs first. Any exception it throws propagates before the
        ' building name and contact checks below.
        systemSheets.Check()

        ' 建物名
        If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Settings.SystemSetting.BuildingName, Settings.SystemType) Then
            ' The building name is on row 0 of the system sheet, and that row's header caption is
            ' used in the message.
            Me.SetSheetFocus(0, 0, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.shtSystem.RowHeaders(0).Caption))
        End If

        ' 連絡先
        For contactIndex As Integer = 0 To Settings.SystemSetting.Contacts.Length - 1
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Settings.SystemSetting.Contacts(contactIndex), Settings.SystemType) Then
                ' Contact rows start at row 73 of the system sheet, so contact index 2 focuses row
                ' 75. The message shows the 1-based number, here 3.
                Me.SetSheetFocus(0, 73 + contactIndex, Me.shtSystem)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(212), contactIndex + 1))
            End If
        Next

        ' サーバーシート
        serverSheet = New ServerSheets(Me.shtServerSetting, Settings)
        ' Check is called through the AbstractSheets type, so the member bound is the one visible
        ' on that base type.
        DirectCast(serverSheet, AbstractSheets).Check()

        ' アドレスシート
        addressSheet = New AddressSheets(Me.shtInterfaceAddress, Settings)
        DirectCast(addressSheet, AbstractSheets).Check()

        ' From here serverSetting is Settings.CompliantSetting. The server field, pulse, 128-unit
        ' and TcsNet checks all apply to this one server.
        serverSetting = Settings.CompliantSetting

        ' サーバー名
        If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, serverSetting.Name, Settings.SystemType) Then
            Me.SetSheetFocus(0, ServerDisplayRowCM, Me.shtServerSetting)
            ' The message is built from nested lookups of messages 289 and 237 inside 208, then
            ' formatted with the server row's header caption.
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208, Me.MessageManager.GetMessage(289, Me.MessageManager.GetMessage(237))), Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption))
        End If

        ' IPアドレス
        If Not System.Net.IPAddress.TryParse(serverSetting.IPAddress, Nothing) Then
            Me.SetSheetFocus(2, ServerDisplayRowCM, Me.shtServerSetting)
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption, Me.shtServerSetting.ColumnHeaders(2).Caption))
        End If

        ' サブネットマスク
        If Not String.IsNullOrEmpty(serverSetting.SubnetMask.Replace(".", "")) Then
            If Not System.Net.IPAddress.TryParse(serverSetting.SubnetMask, Nothing) Then
                Me.SetSheetFocus(3, ServerDisplayRowCM, Me.shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption, Me.shtServerSetting.ColumnHeaders(3).Caption))
            End If
        End If

        ' デフォルトゲートウェイ
        If Not String.IsNullOrEmpty(serverSetting.DefaultGateway.Replace(".", "")) Then
            ' The gateway follows the same optional rule as the mask: "..." is skipped, and
            ' anything else must parse as an IP address.
            If Not System.Net.IPAddress.TryParse(serverSetting.DefaultGateway, Nothing) Then
                Me.SetSheetFocus(4, ServerDisplayRowCM, Me.shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption, Me.shtServerSetting.ColumnHeaders(4).Caption))
            End If
        End If

        ' A mask that parses is then checked by CheckValidSubnetMask. A failure reports the same
        ' column and message as a parse failure.
        If Not String.IsNullOrEmpty(serverSetting.SubnetMask.Replace(".", "")) AndAlso Not StringUtility.CheckValidSubnetMask(serverSetting.SubnetMask) Then
            Me.SetSheetFocus(3, ServerDisplayRowCM, Me.shtServerSetting)
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption, Me.shtServerSetting.ColumnHeaders(3).Caption))
        End If

        ' The gateway is validated together with the IP address and mask. It runs after the mask
        ' checks, so a non-blank mask here has already parsed and passed CheckValidSubnetMask.
        If Not String.IsNullOrEmpty(serverSetting.DefaultGateway.Replace(".", "")) AndAlso Not StringUtility.CheckValidDefaultGateway(serverSetting.IPAddress, serverSetting.SubnetMask, serverSetting.DefaultGateway) Then
            Me.SetSheetFocus(4, ServerDisplayRowCM, Me.shtServerSetting)
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption, Me.shtServerSetting.ColumnHeaders(4).Caption))
        End If

        ' 機能未設定のチャンネル
        If SettingUtility.HasNoFunctionChannel(Settings) Then
            ' This error sets no cell focus; only the message is shown.
            Throw New ApplicationException(Me.MessageManager.GetMessage(2001))
        End If

        ' Power meter numbering runs only once all earlier checks have passed. An earlier failure
        ' leaves the numbering untouched.
        NumberingPowerMeterNo()

        ' パルス点数入力チェック
        For pulseIndex As Integer = 0 To serverSetting.PulseCount - 1
            ' Each channel of each pulse interface that has the Pulse function is range-checked
            ' and then checked for a duplicate SerialNo.
            Dim relayInterface As RelayInterface = serverSetting.PulseInterface(pulseIndex)
            For channelIndex As Integer = 0 To relayInterface.Channels.Length - 1
                Dim channel1 As Channel = relayInterface.Channels(channelIndex)
                If channel1.IOFunction = IOFunctions.Pulse Then
                    ' The inclusive range is 0.1 to 99.9: 0.05 and 100 fail, while 0.1 and 99.9
                    ' pass.
                    If channel1.PulseConstants < 0.1 OrElse 99.9 < channel1.PulseConstants Then
                        ' 配線数設定
                        Me.cmbServer.SelectedIndex = serverSetting.No
                        ' 機能
                        Me.SetSheetFocus(1, (pulseIndex * 8) + channelIndex, Me.shtInterfaceSettingPulse)
                        ' The row assumes eight sheet rows per pulse interface. For example,
                        ' pulseIndex 1 and channelIndex 3 focus row 11. The server combo box is
                        ' switched first so that the sheet shows this server.
                        errMsg = Me.MessageManager.GetMessage(222)
                        ' The message is formatted with the server master name, the 1-based
                        ' interface number and the channel name.
                        errMsg = String.Format(errMsg, serverSetting.MasterName, pulseIndex + 1, channel1.Name)
                        Throw New ApplicationException(errMsg)
                    End If
                    ' 重複チェック
                    For pulseIndex2 As Integer = 0 To serverSetting.PulseCount - 1
                        ' Each pulse channel is compared with every pulse channel on every
                        ' interface, not only later ones. A duplicate pair is therefore reported
                        ' at whichever member the outer loop reaches first.
                        Dim relayInterface2 As RelayInterface = serverSetting.PulseInterface(pulseIndex2)
                        For channelNo2 As Integer = 0 To relayInterface2.Channels.Length - 1
                            Dim channel2 As Channel = relayInterface2.Channels(channelNo2)
                            ' Reference identity skips the channel itself. Two distinct channel
                            ' objects with equal values are still compared.
                            If channel1 Is channel2 Then
                                Continue For
                            End If
                            ' Two Pulse channels sharing a SerialNo is an error. Focus goes to
                            ' column 3 on channel1's row, using the same pulseIndex*8+channelIndex
                            ' formula.
                            If channel2.IOFunction = IOFunctions.Pulse AndAlso channel2.SerialNo = channel1.SerialNo Then
                                ' 配線数設定
                                Me.cmbServer.SelectedIndex = serverSetting.No
                                ' 機能
                                Me.SetSheetFocus(3, (pulseIndex * 8) + channelIndex, Me.shtInterfaceSettingPulse)
                                Throw New ApplicationException(MessageManager.GetMessage(291))
                            End If
                        Next
                    Next
                End If
            Next
        Next

        ' デジタル入出力点数チェック
        If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Compliant Then
            ' This check applies only when the controller's built-in IO is Compliant. It counts
            ' DigitalInput channels across both the digital IO and built-in IO interfaces; other
            ' functions are not counted.
            Dim dioChannel As Integer = 0
            For dioRelay As Integer = 0 To Settings.CompliantSetting.DigitalIOInterface.Length - 1
                Dim relayInterface As RelayInterface = Settings.CompliantSetting.DigitalIOInterface(dioRelay)
                For channelCount As Integer = 0 To relayInterface.Channels.Length - 1
                    Dim channel As Channel = relayInterface.Channels(channelCount)
                    If channel.IOFunction = IOFunctions.DigitalInput Then
                        dioChannel += 1
                    End If
                Next
            Next
            For builtInRelay As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface.Length - 1
                Dim relayInterface As RelayInterface = Settings.CompliantSetting.BuiltInIOInterface(builtInRelay)
                For channelCount As Integer = 0 To relayInterface.Channels.Length - 1
                    Dim channel As Channel = relayInterface.Channels(channelCount)
                    If channel.IOFunction = IOFunctions.DigitalInput Then
                        dioChannel += 1
                    End If
                Next
            Next
            ' 32を超える場合はエラー
            If 32 < dioChannel Then
                ' The limit is 32 combined inputs: 32 passes and 33 fails. The limit also fills
                ' the message's second placeholder.
                SetSheetFocus(0, 0, Me.shtInterfaceSettingDio)
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(271), MessageManager.GetMessage(239), 32))
            End If
        End If

        ' 屋外機シート
        outdoorSheet = New OutdoorSheets(Me.shtOutdoor, Settings)
        ' 通信管理番号の歯抜けがあれば自動振り直し
        outdoorSheet.NumberingSerialNoMissing()
        ' Missing communication management numbers are renumbered before the sheet check, so the
        ' check and the LocalSerialNo duplicate test below see the renumbered values.
        DirectCast(outdoorSheet, AbstractSheets).Check()
        ' 屋外機台数チェック
        If Settings.OutdoorSettings.Count > 48 Then
            ' 屋外機
            Me.SetSheetFocus(0, 0, Me.shtOutdoor)
            ' At most 48 outdoor units are allowed; 49 fails.
            Throw New ApplicationException(MessageManager.GetMessage(288, 48))
        End If
        ' Rows whose Tag is not an OutdoorSetting, such as unused rows, are skipped. The row index
        ' is used for focus and, 1-based, in messages.
        For outdoorRowNo As Integer = 0 To shtOutdoor.MaxRows - 1
            If Not TypeOf Me.shtOutdoor.Rows(outdoorRowNo).Tag Is OutdoorSetting Then
                Continue For
            End If
            Dim outdoor1 As OutdoorSetting = CType(Me.shtOutdoor.Rows(outdoorRowNo).Tag, OutdoorSetting)
            ' None means no interface was chosen, which counts as a missing required value.
            If outdoor1.InterfaceNo = InterfaceNos.None Then
                ' インターフェース
                Me.SetSheetFocus(1, outdoorRowNo, Me.shtOutdoor)
                Throw New ApplicationException(MessageManager.GetMessage(214, Me.shtOutdoor.ColumnHeaders(1).Caption, outdoorRowNo + 1))

            End If
            ' A LineAddress of 0 is treated as unset.
            If outdoor1.LineAddress = 0 Then
                ' 回線番号
                Me.SetSheetFocus(2, outdoorRowNo, Me.shtOutdoor)
                Throw New ApplicationException(MessageManager.GetMessage(229))
            End If
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, outdoor1.UnitName, Settings.SystemType) Then
                ' 室外機
                Me.SetSheetFocus(5, outdoorRowNo, Me.shtOutdoor)
                ' The message combines the unit-name column caption, the corner header caption and
                ' the 1-based row number.
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(208), String.Format("{0} {1}{2}", Me.shtOutdoor.ColumnHeaders(5).Caption, Me.shtOutdoor.CornerHeaders(0, 0).Caption, outdoorRowNo + 1)))
            End If

            ' 適応能力検索
            Dim outdoorCapacityEntity As OutdoorCapacity = Parameter.EquipmentEntity.GetOutdoorCapacity(outdoor1.UnitType, outdoor1.CapacityNo)

            ' No capacity entry exists for this UnitType and CapacityNo pair, so the capacity cell
            ' is focused.
            If outdoorCapacityEntity Is Nothing Then
                ' 容量
                Me.SetSheetFocus(4, outdoorRowNo, Me.shtOutdoor)
                Throw New ApplicationException(MessageManager.GetMessage(284))
            End If

            ' 接続する室内機の台数を取得
            Dim indoorList2 As List(Of IndoorSetting) = Settings.ZoneSetting.GetConnectedIndoorList(outdoor1, False)
            ' An outdoor unit with no connected indoor units is rejected.
            If indoorList2.Count = 0 Then
                ' 屋外機
                Me.SetSheetFocus(2, outdoorRowNo, Me.shtOutdoor)
                Throw New ApplicationException(MessageManager.GetMessage(293))
            End If
            ' One pass over the connected indoor units does two things. It rejects a non-multi
            ' indoor unit under a multi outdoor unit, and it requires at least one connected
            ' indoor unit to be a parent.
            Dim hasNoParent As Boolean = True
            For Each indoor2 As IndoorSetting In indoorList2
                If outdoor1.IsMulti AndAlso indoor2.IsMulti = False Then
                    ' 種差 マルチ種と単一種の室内機を混在させることはできません。
                    Me.SetSheetFocus(2, outdoorRowNo, Me.shtOutdoor)
                    Throw New ApplicationException(MessageManager.GetMessage(297))
                End If
                If indoor2.IsParent Then
                    hasNoParent = False
                End If
            Next
            If hasNoParent Then
                ' 屋外機 室内機に親機が含まれていなければならない
                Me.SetSheetFocus(2, outdoorRowNo, Me.shtOutdoor)
                Throw New ApplicationException(MessageManager.GetMessage(244))
            End If
            '通信管理番号のチェック
            For Each o As OutdoorSetting In Settings.OutdoorSettings
                ' 自分自身はチェックしない
                If o Is outdoor1 Then
                    Continue For
                End If
                ' Each outdoor unit is compared with every other. Same Server, InterfaceNo and
                ' LineAddress means a duplicate address (message 234). A shared LocalSerialNo is
                ' an error (message 292) regardless of server or interface, so those numbers must
                ' be unique across all outdoor units.
                If o.Server = outdoor1.Server AndAlso _
                o.InterfaceNo = outdoor1.InterfaceNo AndAlso _
                o.LineAddress = outdoor1.LineAddress Then
                    'インターフェース 回線番号
                    Me.SetSheetFocus(1, outdoorRowNo, Me.shtOutdoor)
                    Throw New ApplicationException(MessageManager.GetMessage(234))
                End If
                If o.LocalSerialNo = outdoor1.LocalSerialNo Then
                    ' 通信管理番号
                    Me.SetSheetFocus(9, outdoorRowNo, Me.shtOutdoor)
                    Throw New ApplicationException(MessageManager.GetMessage(292))
                End If
            Next
        Next
        ' 全室内機台数取得
        Dim indoorCount As Integer = Settings.ZoneSetting.GetIndoorList().Count
        ' 設定された室内機台数より多い場合
        If Settings.SystemSetting.IndoorUnitCount < indoorCount Then
            ' 入力された室内機台数
            SetSheetFocus(0, 6, Me.shtSystem)
            ' The declared indoor unit count must equal the actual number of units. Declaring 10
            ' with 12 present gives message 220; declaring 12 with 10 present gives 221.
            Throw New ApplicationException(MessageManager.GetMessage(220))
        End If
        ' 設定された室内機台数より少ない場合
        If Settings.SystemSetting.IndoorUnitCount > indoorCount Then
            ' 入力された室内機台数
            SetSheetFocus(0, 6, Me.shtSystem)
            Throw New ApplicationException(MessageManager.GetMessage(221))
        End If
        '1つの制御サーバーあたり128台を超えていた場合は登録を行わない
        If Settings.ZoneSetting.GetIndoorListToServer(serverSetting.No).Count > 128 Then
            ' At most 128 indoor units are allowed on this server. The error switches to the
            ' indoor tab instead of focusing a cell.
            Me.tabSetting.SelectTab(Me.IndoorTabPage)
            Throw New ApplicationException(MessageManager.GetMessage(249, 128, serverSetting.MasterName))
        End If

        ' 制御サーバーの入力チェック
        Dim i As Integer
        For i = 0 To serverSetting.TcsNetCount - 1
            Dim TcsInterface As RelayInterface = serverSetting.TcsNetInterface(i)
            ' This is the same as a count above 64 for this server and interface: 64 passes and 65
            ' fails.
            If Not Settings.ZoneSetting.GetindoorListToInterface(serverSetting.No, TcsInterface.InterfaceNo).Count <= 64 Then
                Me.tabSetting.SelectTab(Me.IndoorTabPage)
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(298), 64, serverSetting.MasterName, TcsInterface.InterfaceNo))
            End If
        Next

        ' 室内機
        Dim asked As Boolean = False
        ' These flags persist across all zones. asked is set once any indoor unit's family group
        ' differs from its full family group, and shown ensures the confirmation appears at most
        ' once per run.
        Dim shown As Boolean = False
        ' Each zone is checked in turn: the zone name, required fields for each indoor unit, multi
        ' compatibility, capacity, pairwise address and family checks, then communication
        ' management number checks before and after renumbering.
        For Each zone1 As ZoneComposite In Settings.ZoneSetting.GetZoneList()
            Dim indoorListForZone As List(Of IndoorSetting)
            Dim indoorList As List(Of IndoorSetting)
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, zone1.Name, Settings.SystemType) Then
                ' エリア名
                SetZoneFocus(zone1)
                Me.tabSetting.SelectTab(Me.IndoorTabPage)
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(213), zone1.Name))
            End If
            ' indoorListForZone holds the zone's own units, and its index is used as the indoor
            ' sheet row after SetZoneFocus selects the zone. indoorList holds every indoor unit,
            ' for cross-zone comparisons.
            indoorListForZone = zone1.GetIndoorList(False)
            indoorList = Settings.ZoneSetting.GetIndoorList()
            Dim indoorIndex As Integer
            For indoorIndex = 0 To indoorListForZone.Count - 1
                Dim indoor1 As IndoorSetting
                indoor1 = indoorListForZone(indoorIndex)
                ' インターフェース：必須項目チェック
                If indoor1.InterfaceNo = InterfaceNos.None Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「インターフェース」
                    Me.SetSheetFocus(1, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(1).Caption, indoorIndex + 1))

                End If

                '回路入力必須チェック
                If indoor1.LineAddress = 0 Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「回路」
                    Me.SetSheetFocus(3, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(3).Caption, indoorIndex + 1))
                End If


                ' 機種：必須項目チェック
                If indoor1.ModelNo = 0 Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「機種」
                    Me.SetSheetFocus(4, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(4).Caption, indoorIndex + 1))
                End If

                '機種名：必須項目チェック
                If String.IsNullOrEmpty(indoor1.ModelName) Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 機種名
                    Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(7).Caption, indoorIndex + 1))
                End If

                If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, indoor1.ModelName, Settings.SystemType) Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 機種名
                    Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(208, shtIndoor.ColumnHeaders(7).Caption))
                End If

                ' 室内機名：必須項目チェック
                If String.IsNullOrEmpty(indoor1.UnitName) Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「室内機名」
                    Me.SetSheetFocus(8, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(8).Caption, indoorIndex + 1))
                End If

                ' 室内機名
                If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, indoor1.UnitName, Settings.SystemType) Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)
                    ' シート 「室内機名」
                    Me.SetSheetFocus(8, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(208, shtIndoor.ColumnHeaders(8).Caption))
                End If

                ' 配置エリア：必須項目チェック
                If indoor1.AreaNo = 0 Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「配置エリア」
                    Me.SetSheetFocus(11, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(11).Caption, indoorIndex + 1))
                End If

                ' データ項目(テナント名)
                If indoor1.TenantNo = 0 Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「テナント名」
                    Me.SetSheetFocus(10, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(10).Caption, indoorIndex + 1))
                End If

                ' データ項目(階数)
                If indoor1.FloorNo = 0 Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「階数」
                    Me.SetSheetFocus(9, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(9).Caption, indoorIndex + 1))
                End If


                ' A multi unit must have a connected outdoor unit. Its capacity's UnitType bits
                ' must include every bit of the outdoor UnitType. For example, outdoor 0b0100 with
                ' indoor 0b0110 gives 0b0100 and passes, while indoor 0b0010 gives 0 and fails. A
                ' missing capacity entry is left to the general lookup below.
                If indoor1.IsMulti Then

                    Dim outdoor As OutdoorSetting = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor1)
                    If outdoor Is Nothing Then
                        ' エリア クリア
                        Me.SetZoneFocus(zone1)

                        ' シート 「インターフェース」
                        Me.SetSheetFocus(1, indoorIndex, Me.shtIndoor)
                        Throw New ApplicationException(MessageManager.GetMessage(219))
                    End If
                    ' 適応能力検索
                    Dim multiIndoorCapacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(Convert.ToInt32(indoor1.ModelType), indoor1.CapacityNo)
                    If multiIndoorCapacity IsNot Nothing AndAlso (multiIndoorCapacity.UnitType And outdoor.UnitType) <> outdoor.UnitType Then
                        Me.SetZoneFocus(zone1)
                        Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                        Dim indoorModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(Convert.ToInt32(indoor1.ModelType))
                        Dim outdoorModel As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(Convert.ToInt32(outdoor.UnitType))
                        ' Model names fall back to the enum's ToString when no model entry is
                        ' found, so the message can always be built.
                        Throw New ApplicationException( _
                            MessageManager.GetMessage(241, _
                                If(outdoorModel IsNot Nothing, outdoorModel.Name, outdoor.UnitType.ToString()), _
                                outdoor.ModelName, _
                                If(indoorModel IsNot Nothing, indoorModel.Name, indoor1.ModelType.ToString()), _
                                indoor1.ModelName))
                    End If

                End If


                ' 適応能力検索
                Dim indoorCapacityEntity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoor1.ModelType, indoor1.CapacityNo)

                ' Every indoor unit, multi or not, must have a capacity entry for its ModelType
                ' and CapacityNo.
                If indoorCapacityEntity Is Nothing Then
                    ' 容量
                    Me.SetZoneFocus(zone1)
                    Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(284))
                End If

                ' The count starts at 1 to include indoor1 itself. It grows by one for each other
                ' unit whose ParentID equals indoor1's ModelID, but only when indoor1 is a parent.
                ' A parent with three children therefore reaches 4.
                Dim intChildMultiCount As Integer = 1

                ' 機種入力エラーチェック
                For Each indoor2 As IndoorSetting In indoorList

                    ' 同一室内機はチェックしない
                    If indoor2 Is indoor1 Then
                        Continue For
                    End If
                    ' Duplicate central addresses are checked only when the option is on, both
                    ' units are parents on the same server and interface, and both addresses are
                    ' above 0. When this branch throws, the line-address branch is not reached for
                    ' that pair.
                    If Settings.OptionSetting.CentralAddresCheck AndAlso indoor1.Server = indoor2.Server AndAlso indoor1.InterfaceNo = indoor2.InterfaceNo AndAlso
                    indoor1.IsParent AndAlso indoor2.IsParent AndAlso
                        indoor1.CentralAddress > 0 AndAlso indoor2.CentralAddress > 0 AndAlso
                        indoor1.CentralAddress = indoor2.CentralAddress Then
                        Me.SetZoneFocus(zone1)
                        Me.SetSheetFocus(2, indoorIndex, Me.shtIndoor)
                        Throw New ApplicationException(MessageManager.GetMessage(278))
                    ElseIf (indoor1.Server = indoor2.Server AndAlso
                        (indoor1.InterfaceNo = indoor2.InterfaceNo AndAlso
                        (indoor1.LineAddress = indoor2.LineAddress))) Then
                        ' On the same server, interface and line, an identical ModelNo is an error
                        ' (235). A multi unit and a custom unit together is an error (281) in
                        ' either order. Any other model mix on one line passes.
                        If indoor1.ModelNo = indoor2.ModelNo Then
                            ' 機種が同じであればエラー。
                            Me.SetZoneFocus(zone1)
                            Me.SetSheetFocus(4, indoorIndex, Me.shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(235))
                        ElseIf indoor1.IsMulti AndAlso indoor2.IsCustom Then
                            'マルチタイプの子機を登録した後に同じアドレスに別の回線を登録した場合、アドレスが重なる場合があります。
                            'アドレスをずらしてください。
                            Me.SetZoneFocus(zone1)
                            Me.SetSheetFocus(1, indoorIndex, Me.shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(281))
                        ElseIf indoor1.IsCustom AndAlso indoor2.IsMulti Then
                            'マルチタイプの子機を登録した後に同じアドレスに別の回線を登録した場合、アドレスが重なる場合があります。
                            'アドレスをずらしてください。
                            Me.SetZoneFocus(zone1)
                            Me.SetSheetFocus(1, indoorIndex, Me.shtIndoor)
                            Throw New ApplicationException(MessageManager.GetMessage(281))
                        End If
                    End If

                    If indoor1.IsParent AndAlso indoor1.ModelID = indoor2.ParentID Then
                        intChildMultiCount += 1
                    End If

                    ' This test is skipped once asked is set, so the family group lookups stop
                    ' after the first mismatch.
                    If Not asked AndAlso Settings.ZoneSetting.GetFamilyGroup(indoor2).Count <> Settings.ZoneSetting.GetFamilyGroupAll(indoor2).Count Then
                        asked = True
                    End If

                Next

                ' Exceeding the family size limit is reported on column 6 of indoor1's row.
                If intChildMultiCount > ConstUtility.GetMaxFamily() Then
                    ' エリア クリア
                    Me.SetZoneFocus(zone1)

                    ' シート 「機種名」
                    Me.SetSheetFocus(6, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(MessageManager.GetMessage(246))
                End If
            Next

            ' The confirmation is shown once, after the first zone in which a mismatch was found.
            ' Anything other than OK aborts with OperationCanceledException.
            If asked AndAlso Not shown Then
                shown = True
                If Me.MessageManager.Show(279, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> System.Windows.Forms.DialogResult.OK Then
                    ' 親子割付けをして下さい。
                    Throw New OperationCanceledException()
                End If
            End If

            ' This check runs before renumbering and covers only nonzero numbers the user entered.
            ' The skip condition drops any pair where indoor1 is not a parent, so only two parents
            ' sharing a LocalSerialNo raise message 294.
            For serialRowNo As Integer = 0 To indoorListForZone.Count - 1
                Dim indoor1 As IndoorSetting = indoorListForZone(serialRowNo)
                If indoor1.LocalSerialNo <> 0 Then
                    For Each indoor3 As IndoorSetting In indoorList
                        If indoor1.Equals(indoor3) OrElse Not indoor3.LocalSerialNo <> 0 OrElse Not indoor1.IsParent Then
                            Continue For
                        End If
                        If indoor3.IsParent Then
                            If indoor1.LocalSerialNo = indoor3.LocalSerialNo Then
                                ' エリア クリア
                                Me.SetZoneFocus(zone1)

                                ' シート 「通信管理番号」
                                Me.SetSheetFocus(19, serialRowNo, Me.shtIndoor)
                                Throw New ApplicationException(MessageManager.GetMessage(294))
                            End If
                        End If
                    Next
                End If
            Next

            ' A new IndoorSheets is built for each zone, so missing numbers are renumbered once
            ' per zone iteration before the post-renumbering duplicate check.
            Dim indoorSheet As IndoorSheets = New IndoorSheets(Me.shtIndoor, Settings, Nothing)

            indoorSheet.NumberingSerialNoMissing()

            For rowNo As Integer = 0 To indoorListForZone.Count - 1
                Dim indoor1 As IndoorSetting = indoorListForZone(rowNo)
                ' After renumbering, each pair is checked again. Two parents on the same server,
                ' interface and line with equal LocalSerialNo give 294. Any other two parents with
                ' equal LocalSerialNo give 290, because the narrower test is tried first.
                For Each indoor2 As IndoorSetting In indoorList
                    If indoor1 Is indoor2 Then
                        Continue For
                    End If
                    If indoor1.Server = indoor2.Server AndAlso indoor1.InterfaceNo = indoor2.InterfaceNo AndAlso indoor1.LineAddress = indoor2.LineAddress AndAlso indoor1.IsParent AndAlso indoor2.IsParent AndAlso indoor1.LocalSerialNo = indoor2.LocalSerialNo Then
                        ' エリア クリア
                        Me.SetZoneFocus(zone1)

                        ' シート 「通信管理番号」
                        Me.SetSheetFocus(19, rowNo, Me.shtIndoor)
                        Throw New ApplicationException(MessageManager.GetMessage(294))
                    End If
                    If indoor1.IsParent AndAlso indoor2.IsParent AndAlso indoor1.LocalSerialNo = indoor2.LocalSerialNo Then
                        ' エリア クリア
                        Me.SetZoneFocus(zone1)

                        ' シート 「通信管理番号」
                        Me.SetSheetFocus(19, rowNo, Me.shtIndoor)
                        Throw New ApplicationException(MessageManager.GetMessage(290))
                    End If
                Next
            Next
        Next
        ' エリア，テナント，フロア名の登録
        CheckZoneNameSetting(Settings.ZoneNameSetting.FloorNames, ZoneNameItems.Floor)
        ' Floor, monthly report tenant, tenant and area name lists are each validated by
        ' CheckZoneNameSetting, in that order.
        CheckZoneNameSetting(Settings.ZoneNameSetting.MonthlyReportTenants, ZoneNameItems.MonthlyReportTenant)
        CheckZoneNameSetting(Settings.ZoneNameSetting.TenantNames, ZoneNameItems.Tenant)
        CheckZoneNameSetting(Settings.ZoneNameSetting.AreaNames, ZoneNameItems.Area)

        ' レベルタブ
        For levelNo As Integer = 0 To Settings.LevelSetting.Levels.Length - 1
            ' Level names are checked for excluded characters. The error gives the 1-based level
            ' number and sets no focus.
            Dim level As LevelEntity = Settings.LevelSetting.Items(levelNo)

            ' レベル名
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, level.Name, Settings.SystemType) Then
                Throw New ApplicationException(String.Format(MessageManager.GetMessage(213), levelNo + 1))
            End If
        Next

    End Sub

#End Region

End Class
