' Validates the whole configuration held in Me.Settings before touch-panel registration and stops
' at the first rule that fails. It runs the checks in a fixed order: system, server and address
' sheets; the network settings of each gateway server and the controller; digital I/O counts;
' pulse channels; outdoor units; indoor units by zone; custom units; zone names; and levels.
' Before most throws it moves the UI to the offending cell with SetSheetFocus (column, row,
' sheet), SetZoneFocus, the setting tab or the server combo. It then raises an
' ApplicationException whose text comes from MessageManager. The numbering calls rewrite serial
' numbers between checks, so later checks see the renumbered values. One prompt can end the run
' with an OperationCanceledException instead.
Option Strict On
Option Explicit On

Imports System.Net
Imports Midarel.Entity
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Sheets

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "チェック"

    ''' <summary>
    ''' タッチパネル登録
    ''' </summary>
    Private Sub CheckTouchScreen()

        '******************************************************
        '* システムシート
        '******************************************************
        Dim systemSheet As New SystemSheets(shtSystem, Me.Settings)
        ' The sheet object's own Check runs before the setting-level rules below, so anything it
        ' rejects is reported before any of them.
        systemSheet.Check()

        ' The building name is tested against SystemDefault.ExclusionString together with the
        ' system type. On a hit, focus goes to the first cell of the system sheet, and the caption
        ' of its first row header goes into message 208.
        If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Me.Settings.SystemSetting.BuildingName, Me.Settings.SystemType) = True Then
            SetSheetFocus(0, 0, shtSystem)

            Throw New ApplicationException(Me.MessageManager.GetMessage(208, shtSystem.RowHeaders(0).Caption))
        End If

        ' The graph range rule applies only when graph settings are allowed. Equal bounds also
        ' fail, so a maximum of 30 with a minimum of 30 is rejected just like a maximum of 20 with
        ' a minimum of 30.
        If SystemDefault.AllowSettingGraph = True Then
            If Me.Settings.SystemSetting.TemperatureGraphDisplayMaximum <= Me.Settings.SystemSetting.TemperatureGraphDisplayMinimum Then
                Throw New ApplicationException(Me.MessageManager.GetMessage(906, shtSystem.RowHeaders(30).Caption, shtSystem.RowHeaders(InterfaceAddressEndRowBAC).Caption))
            End If
        End If

        ' Contact n sits on system-sheet row 73 + n, and the message shows n + 1. For example, the
        ' third contact (n = 2) focuses row 75 and reports 3.
        For n As Integer = 0 To Me.Settings.SystemSetting.Contacts.Length - 1
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, Me.Settings.SystemSetting.Contacts(n), Me.Settings.SystemType) = True Then
                ' Focus is set before the throw so that the user lands on the bad contact row when
                ' the exception is shown.
                SetSheetFocus(0, 73 + n, shtSystem)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(212), n + 1))
            End If
        Next

        '******************************************************
        '* サーバー設定シート
        '******************************************************
        Dim serverSheet As New ServerSheets(shtServerSetting, Me.Settings)
        ' The server and address sheets each validate themselves before the per-server network
        ' checks that follow.
        serverSheet.Check()

        '******************************************************
        '* インターフェースアドレス設定シート
        '******************************************************
        Dim interfaceAddresssheets As New AddressSheets(shtInterfaceAddress, Me.Settings)
        interfaceAddresssheets.Check()

        '********************************************
        '本体NIC種々チェック
        '********************************************
        Dim gatawayServerIPAddress As String
        ' Gateway server i is shown on server-sheet row i + 1, so server 0 maps to row 1. Columns
        ' 2, 3 and 4 hold the IP address, subnet mask and default gateway, and their header
        ' captions go into message 209.
        For i As Integer = 0 To Me.Settings.GatawayServerSettings.Length - 1
            Dim serverConfig As ServerSetting = Me.Settings.GatawayServerSettings(i)

            ' The server name uses the same exclusion-character test as the building name. Its
            ' message nests messages 237 and 289 inside 208, followed by the caption of the
            ' server's row header.
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, serverConfig.Name, Me.Settings.SystemType) = True Then
                SetSheetFocus(0, i + 1, shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208, Me.MessageManager.GetMessage(289, Me.MessageManager.GetMessage(237))), shtServerSetting.RowHeaders(0, i + 1).Caption))
            End If

            Dim parse As IPAddress = Nothing
            gatawayServerIPAddress = serverConfig.IPAddress
            ' The IP address is required, so a value that IPAddress.TryParse cannot read fails
            ' here, with no blank exemption like the one the mask and gateway get.
            If System.Net.IPAddress.TryParse(gatawayServerIPAddress, parse) = False Then
                SetSheetFocus(2, i + 1, shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, i + 1).Caption, shtServerSetting.ColumnHeaders(2).Caption))
            End If

            'サブネットマスク解析
            If String.IsNullOrEmpty(serverConfig.SubnetMask.Replace(".", "")) = False Then
                ' The same variable is reused for each address being tested, so after this point
                ' it no longer holds the server's IP.
                gatawayServerIPAddress = serverConfig.SubnetMask
                If System.Net.IPAddress.TryParse(gatawayServerIPAddress, parse) = False Then
                    SetSheetFocus(3, i + 1, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, i + 1).Caption, shtServerSetting.ColumnHeaders(3).Caption))
                End If
            End If

            'デフォルトゲートウェー解析
            If String.IsNullOrEmpty(serverConfig.DefaultGateway.Replace(".", "")) = False Then
                gatawayServerIPAddress = serverConfig.DefaultGateway
                If System.Net.IPAddress.TryParse(gatawayServerIPAddress, parse) = False Then
                    SetSheetFocus(4, i + 1, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, i + 1).Caption, shtServerSetting.ColumnHeaders(4).Caption))
                End If
            End If

            '未入力がある場合はチェックを見送る
            If String.IsNullOrEmpty(serverConfig.SubnetMask.Replace(".", "")) = False Then
                ' A mask that parses can still be rejected here by
                ' StringUtility.CheckValidSubnetMask; the focus stays on column 3.
                If StringUtility.CheckValidSubnetMask(serverConfig.SubnetMask) = False Then
                    SetSheetFocus(3, i + 1, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, i + 1).Caption, shtServerSetting.ColumnHeaders(3).Caption))
                End If

            End If

            ' The gateway is judged together with the IP and the mask. If the mask is blank, the
            ' gateway check still runs with that blank mask.
            If String.IsNullOrEmpty(serverConfig.DefaultGateway.Replace(".", "")) = False Then
                '未入力がある場合はチェックを見送る
                If StringUtility.CheckValidDefaultGateway(serverConfig.IPAddress, serverConfig.SubnetMask, serverConfig.DefaultGateway) = False Then
                    SetSheetFocus(4, i + 1, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, i + 1).Caption, shtServerSetting.ColumnHeaders(4).Caption))
                End If
            End If

            Dim ipAsString As String = IPAddress.Parse(serverConfig.IPAddress).ToString
            If ipAsString.StartsWith("192.168.0") = True Then
                SetSheetFocus(2, i + 1, shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, i + 1).Caption, shtServerSetting.ColumnHeaders(2).Caption))
            End If
        Next

        ' For this one server type, the controller setting gets the same name, parse, mask and
        ' gateway checks, but at fixed server-sheet row 9. Unlike the gateway loop, it does not
        ' apply the 192.168.0 prefix rule.
        If Me.Settings.ServerType = Midarel.ServerTypes.Intelli_500BX Then
            Dim row As Integer = 9
            Dim serverConfig As ServerSetting = Me.Settings.ControllerSetting
            ' Name check for the controller row, with the same nested message as the gateway
            ' servers.
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, serverConfig.Name, Me.Settings.SystemType) = True Then
                SetSheetFocus(0, row, shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208, Me.MessageManager.GetMessage(289, Me.MessageManager.GetMessage(237))), shtServerSetting.RowHeaders(0, row).Caption))
            End If

            Dim parse As IPAddress = Nothing
            gatawayServerIPAddress = serverConfig.IPAddress
            ' The controller IP must parse, exactly as a gateway server IP must.
            If System.Net.IPAddress.TryParse(gatawayServerIPAddress, parse) = False Then
                SetSheetFocus(2, row, shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, row).Caption, shtServerSetting.ColumnHeaders(2).Caption))
            End If

            'サブネットマスク解析
            If String.IsNullOrEmpty(serverConfig.SubnetMask.Replace(".", "")) = False Then
                ' The mask is parsed only when it contains something besides dots.
                gatawayServerIPAddress = serverConfig.SubnetMask
                If System.Net.IPAddress.TryParse(gatawayServerIPAddress, parse) = False Then
                    SetSheetFocus(3, row, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, row).Caption, shtServerSetting.ColumnHeaders(3).Caption))
                End If
            End If

            'デフォルトゲートウェー解析
            If String.IsNullOrEmpty(serverConfig.DefaultGateway.Replace(".", "")) = False Then
                ' The gateway is parsed only when it contains something besides dots.
                gatawayServerIPAddress = serverConfig.DefaultGateway
                If System.Net.IPAddress.TryParse(gatawayServerIPAddress, parse) = False Then
                    SetSheetFocus(4, row, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, row).Caption, shtServerSetting.ColumnHeaders(4).Caption))
                End If
            End If

            '未入力がある場合はチェックを見送る
            If String.IsNullOrEmpty(serverConfig.SubnetMask.Replace(".", "")) = False Then
                ' Mask validity for the controller, reported on column 3 of row 9.
                If StringUtility.CheckValidSubnetMask(serverConfig.SubnetMask) = False Then
                    SetSheetFocus(3, row, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, row).Caption, shtServerSetting.ColumnHeaders(3).Caption))
                End If

            End If

            ' Gateway validity for the controller, judged against its own IP and mask.
            If String.IsNullOrEmpty(serverConfig.DefaultGateway.Replace(".", "")) = False Then
                '未入力がある場合はチェックを見送る
                If StringUtility.CheckValidDefaultGateway(serverConfig.IPAddress, serverConfig.SubnetMask, serverConfig.DefaultGateway) = False Then
                    SetSheetFocus(4, row, shtServerSetting)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), shtServerSetting.RowHeaders(0, row).Caption, shtServerSetting.ColumnHeaders(4).Caption))
                End If
            End If
        End If

        '機能未設定がある場合はエラー
        If Utility.SettingUtility.HasNoFunctionChannel(Me.Settings) = True Then
            ' This error sets no sheet focus, so the user gets only the message.
            Throw New ApplicationException(Me.MessageManager.GetMessage(2001))
        End If

        'Ｄ入力チェック
        Dim dioTypes() As IOFunctions = New IOFunctions() {IOFunctions.Status, IOFunctions.Alarm, IOFunctions.DemandControl}
        ' Each of the three digital functions is counted and limited on its own, so that 64 Status
        ' and 64 Alarm channels together are allowed.
        For Each dioType As IOFunctions In dioTypes
            '必要な設定となる端子台情報を取得
            Dim targetChannels As New List(Of Midarel.Entity.Channel)
            ' Where the channels come from depends on the system type, and for AHU also on the
            ' country. For any other system type the list stays empty, the count is 0, and the
            ' limit can never be exceeded.
            Select Case Me.Settings.SystemType
                Case SystemTypes.AHU
                    ' In China, AHU gathers the controller's built-in and I/O-kit channels.
                    ' Elsewhere it gathers the digital I/O channels of every intelligent server.
                    If Me.Settings.CountryType = CountryTypes.China Then

                        '制御ユニット内蔵IO情報
                        For Each ioInterface As RelayInterface In Me.Settings.ControllerBuildInSetting.IOInterface
                            targetChannels.AddRange(ioInterface.Channels)
                        Next

                        '外部I/O情報
                        For Each ioKitSetting As IOKitInterface In Me.Settings.IOKitSettings
                            targetChannels.AddRange(ioKitSetting.Channels)
                        Next
                    Else
                        '知能サーバ外部接続接続I/O情報
                        For Each serverConfig In Me.Settings.IntelligentServerSettings
                            For Each dio In serverConfig.DigitalIOInterface
                                targetChannels.AddRange(dio.Channels)
                            Next
                        Next
                    End If

                ' SkyEye always gathers all three sources: the built-in I/O, the I/O kits and the
                ' controller's digital I/O interfaces.
                Case SystemTypes.SkyEye
                    '制御ユニット内蔵IO情報
                    For Each ioInterface As RelayInterface In Me.Settings.ControllerBuildInSetting.IOInterface
                        targetChannels.AddRange(ioInterface.Channels)
                    Next

                    '外部I/O情報
                    For Each ioKitSetting As IOKitInterface In Me.Settings.IOKitSettings
                        targetChannels.AddRange(ioKitSetting.Channels)
                    Next

                    'Ｄインターフェース
                    For Each dio In Me.Settings.ControllerSetting.DigitalIOInterface
                        targetChannels.AddRange(dio.Channels)
                    Next

            End Select

            '設定されている端子台の数をカウントする
            Dim no As Integer = 0
            ' The count covers channels from every source gathered above, not one interface. For
            ' example, 40 Status channels built in plus 30 on kits gives 70.
            For Each targetChannel As Midarel.Entity.Channel In targetChannels
                If targetChannel.IOFunction = dioType Then
                    no += 1
                End If
            Next

            Dim maxCount As Integer

            ' Each of the three functions is capped at 16 * 4 = 64 channels.
            Select Case dioType

                Case IOFunctions.Status
                    maxCount = 16 * 4

                Case IOFunctions.Alarm
                    maxCount = 16 * 4

                Case IOFunctions.DemandControl
                    maxCount = 16 * 4

            End Select

            ' Continuing the example, 70 > 64, so the DIO sheet is focused and message 271 is
            ' built from the function's display name and 64.
            If no > maxCount Then
                SetSheetFocus(0, 0, shtInterfaceSettingDio)

                ' The function name comes from a message resource that is different for each of
                ' the three types.
                Dim dioName As String = String.Empty
                Select Case dioType
                    Case IOFunctions.Status
                        dioName = Me.MessageManager.GetMessage(239)
                    Case IOFunctions.Alarm
                        dioName = Me.MessageManager.GetMessage(240)
                    Case IOFunctions.DemandControl
                        dioName = Me.MessageManager.GetMessage(243)
                End Select
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(271), dioName, maxCount))
            End If
        Next

        '********************************************
        'パルス設定の種々チェック
        '********************************************
        '項目名を採番
        NumberingPowerMeterNo()
        ' Every pulse interface of every server is walked. For China AHU or SkyEye the interface
        ' comes from the controller's built-in setting instead, indexed by the same pulse number.
        For Each serverConfig As ServerSetting In Me.Settings.ServerSettings
            For pulse As Integer = 0 To serverConfig.PulseCount - 1
                Dim pulseInterface As RelayInterface
                If Me.Settings.CountryType = CountryTypes.China _
                    AndAlso (Me.Settings.SystemType = SystemTypes.AHU _
                    OrElse Me.Settings.SystemType = SystemTypes.SkyEye) Then
                    'AHU、SkyEye 本体部の場合
                    pulseInterface = Me.Settings.ControllerBuildInSetting.PulseInterface(pulse)
                Else
                    pulseInterface = serverConfig.PulseInterface(pulse)
                End If

                ' Only channels whose function is Pulse are checked; other channels on the
                ' interface are ignored.
                For ch As Integer = 0 To pulseInterface.Channels.Length - 1
                    Dim pulseChannel As Midarel.Entity.Channel = pulseInterface.Channels(ch)
                    If pulseChannel.IOFunction = IOFunctions.Pulse Then
                        '倍率
                        If pulseChannel.PulseConstants < 0.1 OrElse 99.9 < pulseChannel.PulseConstants Then
                            If Me.Settings.SystemType <> SystemTypes.SkyEye Then
                                ' Server numbers are 1-based and combo entries 0-based, so server
                                ' 1 selects entry 0 and its pulse sheet is shown before focusing.
                                ' SkyEye skips this step.
                                Me.cmbServer.SelectedIndex = serverConfig.No - 1
                            End If

                            ' The pulse sheet lays out eight rows per interface, so interface 1,
                            ' channel 3 is row 1 * 8 + 3 = 11, in column 1.
                            SetSheetFocus(1, pulse * 8 + ch, shtInterfaceSettingPulse)

                            'パラメータでメッセージを作成
                            Dim message As String = MessageManager.GetMessage(222)
                            ' Message 222 is filled with the server's master name, the 1-based
                            ' interface number and the channel name.
                            message = String.Format(message, serverConfig.MasterName, pulse + 1, pulseChannel.Name)

                            Throw New ApplicationException(message)

                        End If

                        'グループ化可能で、表示名称が入力されていない場合
                        If SystemDefault.AllowGroupingPulseChannel = True AndAlso String.IsNullOrEmpty(pulseChannel.DisplayName) = True Then
                            Dim pulseRow As Integer = pulse * 8 + ch
                            SetSheetFocus(2, pulseRow, shtInterfaceSettingPulse)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtInterfaceSettingPulse.ColumnHeaders(2, 1).Caption, pulseRow + 1))

                        End If

                        'グループ化設定がされている場合、シリアル番号重複チェック

                        For p As Integer = 0 To serverConfig.PulseCount - 1
                            Dim pulseIf As RelayInterface
                            If Me.Settings.CountryType = CountryTypes.China _
                                AndAlso (Me.Settings.SystemType = SystemTypes.AHU _
                                OrElse Me.Settings.SystemType = SystemTypes.SkyEye) Then
                                'AHU、SkyEye 本体部の場合
                                pulseIf = Me.Settings.ControllerBuildInSetting.PulseInterface(p)
                            Else
                                pulseIf = serverConfig.PulseInterface(p)
                            End If

                            For c As Integer = 0 To pulseIf.Channels.Length - 1
                                Dim cnl As Midarel.Entity.Channel = pulseIf.Channels(c)
                                If pulseChannel Is cnl Then Continue For

                                ' Duplicate serials are reported on column 3 of the outer
                                ' channel's row. The combo is switched here for every system type,
                                ' including SkyEye.
                                If cnl.IOFunction = IOFunctions.Pulse AndAlso cnl.SerialNo = pulseChannel.SerialNo Then
                                    Me.cmbServer.SelectedIndex = serverConfig.No - 1
                                    SetSheetFocus(3, pulse * 8 + ch, shtInterfaceSettingPulse)
                                    Throw New ApplicationException(Me.MessageManager.GetMessage(291))
                                End If
                            Next
                        Next
                    End If
                Next
            Next
        Next

        '******************************************************
        '* 外気処理ユニットシート
        '******************************************************
        Dim outdoorSheet As New OutdoorSheets(shtOutdoor, Me.Settings)
        'Ｔｃｓネットの欠番チェック
        outdoorSheet.NumberingSerialNoMissingTsc()

        outdoorSheet.CheckInterfaceCount()
        outdoorSheet.Check()

        'ＴPCS入力数チェック
        Dim totalValidInterface As Integer = 0
        ' Each Tcs net allows 24 outdoor parents. For AHU the nets of all intelligent servers are
        ' summed; for example, 3 + 2 nets give 24 * 5 = 120. For SkyEye, MultiLocal and DualLocal,
        ' only the controller's nets count.
        Select Case Me.Settings.SystemType
            Case SystemTypes.AHU
                For Each serverConfig In Me.Settings.IntelligentServerSettings
                    totalValidInterface += 24 * serverConfig.TcsNetCount
                Next

            ' Any other system type leaves the capacity at 0, so any multi parent outdoor unit
            ' fails the check below.
            Case SystemTypes.SkyEye, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: SkyEye's branch (the controller's nets, which their file manager writes)
                totalValidInterface = 24 * Me.Settings.ControllerSetting.TcsNetCount
        End Select

        Dim totalOutdoor As Integer = 0
        ' Only units that are both multi and parent are counted against this limit.
        For Each outdoorConfig As OutdoorSetting In Me.Settings.OutdoorSettings
            If outdoorConfig.IsMulti = True _
            AndAlso outdoorConfig.IsParent = True Then
                '親機のみ計数する
                totalOutdoor += 1
            End If
        Next
        '最大数は24*8=24*Tcsネット戸数
        If totalOutdoor > totalValidInterface Then
            SetSheetFocus(0, 0, shtOutdoor)
            Throw New ApplicationException(Me.MessageManager.GetMessage(288, totalValidInterface))
        End If

        '外気処理ユニット数と空調機数の合計チェック
        For buildingNo As Integer = 0 To 4
            totalOutdoor += Settings.ZoneSetting.GetOtherList(buildingNo).Count
        Next

        '256　→512台まで拡張
        If totalOutdoor > 512 Then
            SetSheetFocus(0, 0, shtOutdoor)
            Throw New ApplicationException(Me.MessageManager.GetMessage(248, 512))
        End If


        ' Sheet rows are walked instead of the settings list, so that the focus row equals the row
        ' the unit is shown on. Rows whose Tag is not an OutdoorSetting, such as blank rows, are
        ' skipped.
        For rowIndex As Integer = 0 To shtOutdoor.MaxRows - 1
            If Not TypeOf shtOutdoor.Rows(rowIndex).Tag Is OutdoorSetting Then Continue For

            Dim outdoor As OutdoorSetting = DirectCast(shtOutdoor.Rows(rowIndex).Tag, OutdoorSetting)

            ' An interface number or line address of 0 counts as not entered, and each is reported
            ' on its own column.
            If outdoor.InterfaceNo = 0 Then
                SetSheetFocus(1, rowIndex, shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(233))
            End If

            If outdoor.LineAddress = 0 Then
                SetSheetFocus(2, rowIndex, shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(229))
            End If

            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, outdoor.UnitName, Me.Settings.SystemType) = True Then
                SetSheetFocus(5, rowIndex, shtOutdoor)
                ' The message names the unit-name column and the corner header text followed by
                ' the 1-based row. For example, row index 4 shows 5.
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208), String.Format("{0} {1}{2}", shtOutdoor.ColumnHeaders(5).Caption, shtOutdoor.CornerHeaders(0, 0).Caption, rowIndex + 1)))
            End If

            ' The unit type and capacity number must match an entry in the equipment master; if no
            ' entry matches, column 4 is focused.
            Dim capacityMaster = Parameter.EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)

            If capacityMaster Is Nothing Then
                SetSheetFocus(4, rowIndex, shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(284))

            End If

            '接続室内機の存在確認
            Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, False)
            If indoorList.Count = 0 Then
                SetSheetFocus(2, rowIndex, shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(293))
            Else
                Dim existParent As Boolean = True
                For Each connectedIndoor As Midarel.Entity.IndoorSetting In indoorList
                    ' A multi outdoor unit accepts only multi indoor units, and the first
                    ' non-multi one found raises message 297.
                    If outdoor.IsMulti = True Then
                        If Not connectedIndoor.IsMulti Then
                            '新システムのM-NETにEXセット設定はない
                            SetSheetFocus(2, rowIndex, shtOutdoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(297))
                        End If
                    End If

                    ' existParent is cleared as soon as any connected indoor unit is a parent. If
                    ' it is still True after the loop, no parent was found and message 244 is
                    ' raised.
                    If connectedIndoor.IsParent Then
                        existParent = False
                    End If
                Next

                If existParent = True Then
                    SetSheetFocus(2, rowIndex, shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(244))
                End If
            End If

            ' Each outdoor unit is compared with every other one in the settings, and it skips
            ' itself by reference.
            For Each outdoorConfig As OutdoorSetting In Me.Settings.OutdoorSettings
                If outdoorConfig Is outdoor Then
                    Continue For
                End If

                ' The combination of server, interface and line address must be unique among
                ' outdoor units.
                If outdoorConfig.Server = outdoor.Server AndAlso outdoorConfig.InterfaceNo = outdoor.InterfaceNo AndAlso outdoorConfig.LineAddress = outdoor.LineAddress Then
                    SetSheetFocus(0, rowIndex, shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(234))
                End If
                ' Local serial numbers must be unique across all outdoor units, whatever their
                ' server. The error is reported on column 9.
                If outdoorConfig.LocalSerialNo = outdoor.LocalSerialNo Then
                    'ローカルシリアル番号重複
                    SetSheetFocus(9, rowIndex, shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(292))
                End If
            Next
        Next

        '********************************************
        '空調機シートチェック
        '********************************************
        If Me.Settings.SystemSetting.IndoorUnitCount < Me.Settings.ZoneSetting.GetIndoorList.Count Then
            ' The indoor count on the system sheet must equal the number of indoor units actually
            ' configured. Fewer units raises 220 and more raises 221, both focused on system row
            ' 6.
            SetSheetFocus(0, 6, shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage(220))
        End If

        If Me.Settings.SystemSetting.IndoorUnitCount > Me.Settings.ZoneSetting.GetIndoorList.Count Then
            SetSheetFocus(0, 6, shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage(221))
        End If

        '本体毎室内機最大数チェック
        For Each serverConfig As ServerSetting In Me.Settings.ServerSettings
            ' Each server may hold at most 512 indoor units. Only the indoor tab is selected here,
            ' with no cell focus.
            If Me.Settings.ZoneSetting.GetIndoorListToServer(serverConfig.No).Count > 512 Then      '2013/03/26 256 No55 change indoor qty from 256 to 512
                Me.tabSetting.SelectTab(Me.IndoorTabPage)
                'XLのシートをハイライトすることはしない、してもメッセージは表示される
                Throw New ApplicationException(Me.MessageManager.GetMessage(249, 512, serverConfig.MasterName))
            End If

            ' Each of the server's Tcs nets may hold at most 64 indoor units, looked up by the
            ' interface's own number instead of the loop index.
            For if_no As Integer = 0 To serverConfig.TcsNetCount - 1
                Dim getTCS As Midarel.Entity.RelayInterface
                getTCS = serverConfig.TcsNetInterface(if_no)
                If Me.Settings.ZoneSetting.GetindoorListToInterface(serverConfig.No, getTCS.InterfaceNo).Count > 64 Then
                    Me.tabSetting.SelectTab(Me.IndoorTabPage)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(298), 64, serverConfig.MasterName, getTCS.InterfaceNo))
                End If
            Next if_no
        Next

        'フラグを初期化
        Dim isMultiFamily As Boolean = False
        Dim isMultiFamilyShown As Boolean = False

        ' Zones are validated one by one. Row numbers below index the zone's own indoor list,
        ' which SetZoneFocus shows on the indoor sheet.
        For Each zone As Midarel.Entity.ZoneComposite In Me.Settings.ZoneSetting.GetZoneList
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, zone.Name, Me.Settings.SystemType) = True Then
                SetZoneFocus(zone)
                Me.tabSetting.SelectTab(Me.IndoorTabPage)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(213), zone.Name))
            End If

            ' indoors holds this zone's units, while allINDOORs holds every indoor unit in the
            ' configuration, so the duplicate rules below cross zone boundaries.
            Dim indoors As List(Of Midarel.Entity.IndoorSetting) = zone.GetIndoorList(False)

            '全系統の情報を取得
            Dim allINDOORs As List(Of Midarel.Entity.IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()

            For row As Integer = 0 To indoors.Count - 1
                Dim indoorConfig As Midarel.Entity.IndoorSetting = indoors(row)

                ' Required fields are tested in this order: interface, line address, model number,
                ' model name, unit name, area, tenant, floor. The first one missing is reported
                ' through message 214, with the column caption and the 1-based row.
                If indoorConfig.InterfaceNo = 0 Then
                    SetZoneFocus(zone)
                    SetSheetFocus(1, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(1).Caption, row + 1))
                End If

                If indoorConfig.LineAddress = 0 Then
                    SetZoneFocus(zone)
                    SetSheetFocus(3, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(3).Caption, row + 1))
                End If

                If indoorConfig.ModelNo = 0 Then
                    SetZoneFocus(zone)
                    SetSheetFocus(4, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(4).Caption, row + 1))
                End If

                If String.IsNullOrEmpty(indoorConfig.ModelName) Then
                    SetZoneFocus(zone)
                    SetSheetFocus(7, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(7).Caption, row + 1))
                End If

                If String.IsNullOrEmpty(indoorConfig.UnitName) Then
                    SetZoneFocus(zone)
                    SetSheetFocus(8, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(8).Caption, row + 1))
                End If

                ' The unit name must be entered and also free of excluded characters. This message
                ' gives only the column caption, without the row.
                If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, indoorConfig.UnitName, Me.Settings.SystemType) = True Then
                    SetZoneFocus(zone)
                    SetSheetFocus(8, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(208, shtIndoor.ColumnHeaders(8).Caption))
                End If

                If indoorConfig.AreaNo = 0 Then
                    SetZoneFocus(zone)
                    SetSheetFocus(11, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(11).Caption, row + 1))
                End If

                If indoorConfig.TenantNo = 0 Then
                    SetZoneFocus(zone)
                    SetSheetFocus(10, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(10).Caption, row + 1))
                End If

                If indoorConfig.FloorNo = 0 Then
                    SetZoneFocus(zone)
                    SetSheetFocus(9, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtIndoor.ColumnHeaders(9).Caption, row + 1))
                End If

                ' Multi indoor units must resolve to a connected outdoor unit, and their capacity
                ' flags must cover the outdoor unit type.
                If indoorConfig.IsMulti = True Then
                    '種々チェック
                    Dim outdoorConfig As OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoorConfig)
                    If outdoorConfig Is Nothing Then
                        SetZoneFocus(zone)
                        SetSheetFocus(1, row, shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(219))
                    End If

                    Dim indoorCap As Midarel.Entity.IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoorConfig.ModelType, indoorConfig.CapacityNo)
                    If indoorCap IsNot Nothing AndAlso (indoorCap.UnitType And outdoorConfig.UnitType) <> outdoorConfig.UnitType Then
                        SetZoneFocus(zone)
                        SetSheetFocus(7, row, shtIndoor)

                        Dim outdoorModelInfo As Midarel.Entity.OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(outdoorConfig.UnitType)
                        Dim indoorModelInfo As Midarel.Entity.IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(indoorConfig.ModelType)
                        ' The message falls back to the raw enum value whenever a model record is
                        ' not found.
                        Throw New ApplicationException(Me.MessageManager.GetMessage(241, If(outdoorModelInfo IsNot Nothing, outdoorModelInfo.Name, outdoorConfig.UnitType.ToString), outdoorConfig.ModelName, If(indoorModelInfo IsNot Nothing, indoorModelInfo.Name, indoorConfig.ModelType.ToString), indoorConfig.ModelName))
                    End If

                End If

                '設定容量master存在確認
                Dim capacityMaster = Parameter.EquipmentEntity.GetIndoorCapacity(indoorConfig.ModelType, indoorConfig.CapacityNo)
                ' Every indoor unit, multi or not, must have a capacity entry in the equipment
                ' master.
                If capacityMaster Is Nothing Then
                    SetZoneFocus(zone)
                    SetSheetFocus(7, row, shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(284))
                End If

                'TenantごとのIFチェック
                Dim countRefresh As Integer = 1
                For Each indore As Midarel.Entity.IndoorSetting In allINDOORs
                    If indore Is indoorConfig Then
                        Continue For
                    End If

                    '同一設定アドレスエラーチェック
                    If Me.Settings.OptionSetting.CentralAddresCheck Then
                        '親機の場合のみCAの重複チェックを行う
                        If indoorConfig.Server = indore.Server AndAlso
                            indoorConfig.InterfaceNo = indore.InterfaceNo AndAlso
                            indoorConfig.IsParent AndAlso
                            indore.IsParent AndAlso
                            indoorConfig.CentralAddress > 0 AndAlso
                            indore.CentralAddress > 0 AndAlso
                            indoorConfig.CentralAddress = indore.CentralAddress Then
                            SetZoneFocus(zone)
                            SetSheetFocus(2, row, shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(278))
                        End If

                    End If

                    ' Two units at the same server, interface and line address may not share a
                    ' model number. Multi and custom units may not sit at the same address either.
                    If indoorConfig.Server = indore.Server AndAlso indoorConfig.InterfaceNo = indore.InterfaceNo AndAlso indoorConfig.LineAddress = indore.LineAddress Then
                        If indoorConfig.ModelNo = indore.ModelNo Then
                            SetZoneFocus(zone)
                            SetSheetFocus(4, row, shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(235))
                        End If

                        If (indoorConfig.IsMulti AndAlso indore.IsCustom) _
                        OrElse (indoorConfig.IsCustom AndAlso indore.IsMulti) Then
                            SetZoneFocus(zone)
                            SetSheetFocus(1, row, shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(281))
                        End If

                    End If

                    If indoorConfig.IsParent AndAlso indoorConfig.ModelID = indore.ParentID Then
                        countRefresh += 1
                    End If

                    'ファミリーデスクがある場合、
                    If isMultiFamily = False Then
                        ' Once any unit's family group differs from its full family group, the
                        ' flag is set and further lookups are skipped for the rest of the run.
                        If Me.Settings.ZoneSetting.GetFamilyGroup(indore).Count <> Me.Settings.ZoneSetting.GetFamilyGroupAll(indore).Count Then
                            isMultiFamily = True
                        End If
                    End If
                Next indore

                ' The family size is capped by ConstUtility.GetMaxFamily. Continuing the example,
                ' 4 fails only if that cap is below 4.
                If countRefresh > Utility.ConstUtility.GetMaxFamily() Then
                    SetZoneFocus(zone)
                    SetSheetFocus(0, row, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(246))
                End If

            Next

            If isMultiFamily = True AndAlso isMultiFamilyShown = False Then
                isMultiFamilyShown = True
                ' Any answer other than OK ends validation with OperationCanceledException, which
                ' is a different exception type from the ApplicationException used by every
                ' validation failure.
                If Me.MessageManager.Show(279, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> DialogResult.OK Then
                    Throw New OperationCanceledException()
                End If
            End If

            For row As Integer = 0 To indoors.Count - 1
                Dim indoorConfig As Midarel.Entity.IndoorSetting = indoors(row)

                'シリアルNoチェック
                If indoorConfig.LocalSerialNo = 0 Then
                    'PCSの管理外となっている機器があるため未採番エラーを削除する
                    Continue For
                End If
                ' This first serial pass compares only parent units with other parent units,
                ' skipping any unit whose serial is 0. A non-parent unit is never checked here.
                For Each ind As Midarel.Entity.IndoorSetting In allINDOORs
                    If indoorConfig.Equals(ind) Then
                        Continue For
                    End If

                    If ind.LocalSerialNo = 0 Then
                        Continue For
                    End If

                    If indoorConfig.IsParent Then
                        'パスコン系は対象外
                        If Not ind.IsParent Then
                            Continue For
                        End If

                        If indoorConfig.LocalSerialNo = ind.LocalSerialNo Then
                            SetZoneFocus(zone)
                            SetSheetFocus(19, row, Me.shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(294))
                        End If
                    End If
                Next
            Next

            '項目名を採番
            Dim indoorSheet As New IndoorSheets(Me.shtIndoor, Me.Settings, Nothing)
            ' Missing serials are numbered before the second pass, so that pass sees the new
            ' numbers. The sheet object is created again for every zone.
            indoorSheet.NumberingSerialNoMissing()

            For row As Integer = 0 To indoors.Count - 1
                Dim indoorConfig As Midarel.Entity.IndoorSetting = indoors(row)

                ' Among parents, a duplicate serial raises 294 when both units share the same
                ' server, interface and line address, and 290 otherwise. Both are reported on
                ' column 19.
                For Each ind As Midarel.Entity.IndoorSetting In allINDOORs
                    If indoorConfig Is ind Then
                        Continue For
                    End If

                    If indoorConfig.Server = ind.Server AndAlso indoorConfig.InterfaceNo = ind.InterfaceNo AndAlso indoorConfig.LineAddress = ind.LineAddress AndAlso indoorConfig.IsParent AndAlso ind.IsParent Then
                        If indoorConfig.LocalSerialNo = ind.LocalSerialNo Then
                            SetZoneFocus(zone)
                            SetSheetFocus(19, row, Me.shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(294))
                        End If
                    Else
                        If indoorConfig.IsParent AndAlso ind.IsParent Then
                            'ローカルシリアル番号チェック
                            If indoorConfig.LocalSerialNo = ind.LocalSerialNo Then
                                SetZoneFocus(zone)
                                SetSheetFocus(19, row, Me.shtIndoor)
                                Throw New ApplicationException(Me.MessageManager.GetMessage(290))
                            End If
                        End If
                    End If
                Next
            Next
        Next zone


        '*************要求Ver8.006　②②②【隊列ソフトＪ（タッチパネル表示）】**************
        'if new touch screen version then skip cstm serial no check.
        If Utility.SettingUtility.CheckTouchScreenNewVersion(Me.Settings) = False Then
            Dim customSheet As New CustomSheets(shtCustom, Me.Settings, Parameter.EquipmentEntity)
            customSheet.NumberingSerialNoMissing()
        End If

        '所在地　Floor チェック
        CheckZoneNameSetting(Settings.ZoneNameSetting.FloorNames, ZoneNameItems.Floor)
        '月報テナント
        CheckZoneNameSetting(Settings.ZoneNameSetting.MonthlyReportTenants, ZoneNameItems.MonthlyReportTenant)
        'テナント
        CheckZoneNameSetting(Settings.ZoneNameSetting.TenantNames, ZoneNameItems.Tenant)
        'エリア
        CheckZoneNameSetting(Settings.ZoneNameSetting.AreaNames, ZoneNameItems.Area)
        'レベル
        For i As Integer = 0 To Settings.LevelSetting.Levels.Length - 1
            Dim levelItem As LevelEntity = Settings.LevelSetting.Items(i)
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, levelItem.Name, Me.Settings.SystemType) = True Then
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(213), i + 1))
            End If
        Next

    End Sub

#End Region

End Class
