Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Base
Imports Midarel.Entity

Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets

Partial Public Class SystemConfigurationWindow
    Inherits Midarel.SFC.BaseWindow

    ' 室外機台数項目数

    ' シリアル１行に接続できるグラデュの最大数

#Region " Private "

#Region " Check "

    ''' <summary> Web型の入力情報を検証します。 </summary>
    Private Sub CheckWebBased()

        ' ###########################################################################################
        ' システム情報チェック

        ' 建物名称・摘要に使用できない文字が含まれていないかチェックします。
        Dim systemSheet As New SystemSheets(Me.shtSystem, Me.Settings)
        ' The checks stop at the first failure: the offending cell or tab is focused and an
        ' exception carries the message. The order of the sections below decides which error the
        ' user sees first.
        systemSheet.Check()

        ' The building name is the first field checked after the system sheet's own Check. A hit
        ' focuses the first cell of the system sheet, and the message takes the caption of the
        ' sheet's first row header as the field name.
        If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, Me.Settings.SystemSetting.BuildingName, Me.Settings.SystemType) Then
            Me.SetSheetFocus(0, 0, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.shtSystem.RowHeaders.Item(0).Caption))
        End If
        ' Each contact string is tested with the same exclusion list and system type as the
        ' building name. An empty Contacts array makes the loop run zero times.
        For i As Integer = 0 To Me.Settings.SystemSetting.Contacts.Length - 1

            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, Me.Settings.SystemSetting.Contacts(i), Me.Settings.SystemType) Then
                ' Contacts start at row 73 of the system sheet, so contact 0 is row 73 and contact
                ' 2 is row 75. The message numbers contacts from 1.
                Me.SetSheetFocus(0, 73 + i, Me.shtSystem)
                ' Message 212 is filled by String.Format with the 1-based contact number, while
                ' the building name error passes its caption straight to GetMessage.
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(212), i + 1))
            End If

        Next

        ' ###########################################################################################
        ' サーバ

        ' コントローラシートのチェック
        Dim serverSheet As New ServerSheets(Me.shtServerSetting, Me.Settings)
        ' ServerSheets wraps shtServerSetting together with Settings, and its Check runs before
        ' any field of Settings.ServerSettings is read here. Anything it reports therefore comes
        ' ahead of the name and address checks below.
        serverSheet.Check()

        ' アドレスシートチェック
        Dim addressSheet As New AddressSheets(Me.shtInterfaceAddress, Me.Settings)
        ' The address sheet is checked next, still before the server rows are examined, so a
        ' failure in either sheet check is shown before any per-server error.
        addressSheet.Check()

        ' 入力情報チェック（サーバシート)

        ' サーバ名称に使用できない文字が含まれていないかチェックします。
        If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, Me.Settings.ServerSettings(0).Name, Me.Settings.SystemType) Then
            ' ServerSettings(0) occupies row 0 of shtServerSetting and gateway servers follow from
            ' row 1. Column 0 holds the name and columns 2, 3 and 4 the IP address, subnet mask
            ' and default gateway, so each check below focuses its own column.
            Me.SetSheetFocus(0, 0, shtServerSetting)
            ' Message 208 is built from nested lookups: 237 is fetched and passed into 289, and
            ' that result is passed into 208. The outer String.Format then fills the remaining
            ' placeholder with the caption of row header (0, 0).
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208, Me.MessageManager.GetMessage(289, Me.MessageManager.GetMessage(237))), Me.shtServerSetting.RowHeaders.Item(0, 0).Caption))
        End If

        ' IP
        If Not System.Net.IPAddress.TryParse(Me.Settings.ServerSettings(0).IPAddress, Nothing) Then
            ' TryParse is used only as a yes/no test here, because passing Nothing discards the
            ' parsed value. The IP address is parsed again with Parse further down, once it is
            ' known to be valid.
            Me.SetSheetFocus(2, 0, Me.shtServerSetting)
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, 0).Caption, Me.shtServerSetting.ColumnHeaders.Item(2).Caption))
        End If

        ' サブネットマスク
        If Not System.Net.IPAddress.TryParse(Me.Settings.ServerSettings(0).SubnetMask, Nothing) Then
            Me.SetSheetFocus(3, 0, Me.shtServerSetting)
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, 0).Caption, Me.shtServerSetting.ColumnHeaders.Item(3).Caption))
        End If

        ' デフォルトゲートウェイ
        If Not System.Net.IPAddress.TryParse(Me.Settings.ServerSettings(0).DefaultGateway, Nothing) Then
            ' All three address fields must parse before the prefix test, so Parse below cannot
            ' fail on the IP address.
            Me.SetSheetFocus(4, 0, Me.shtServerSetting)
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, 0).Caption, Me.shtServerSetting.ColumnHeaders.Item(4).Caption))
        End If

        ' 192.168.0 で始まるか
        Dim addressString As String = System.Net.IPAddress.Parse(Me.Settings.ServerSettings(0).IPAddress).ToString()
        If addressString.StartsWith("192.168.0") Then
            Me.SetSheetFocus(2, 0, Me.shtServerSetting)
            ' This rejection uses message 209 and column 2, the same text and cell as an
            ' unparsable IP address.
            Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, 0).Caption, Me.shtServerSetting.ColumnHeaders.Item(2).Caption))
        End If

        ' Gateway server i sits on sheet row i + 1 because row 0 belongs to ServerSettings(0). For
        ' example, the third gateway (i = 2) is reported on row 3 with row header (0, 3). An empty
        ' gateway array skips the loop.
        For i As Integer = 0 To Me.Settings.GatawayServerSettings.Length - 1

            ' Each gateway entry goes through the same name, three address and prefix checks as
            ' the web server, in the same order. The first failing field of the earliest gateway
            ' row is the one reported.
            Dim setting As ServerSetting = Me.Settings.GatawayServerSettings(i)

            ' サーバ名称に使用できない文字が含まれていないかチェックします。
            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, setting.Name, Me.Settings.SystemType) Then
                Me.SetSheetFocus(0, i + 1, shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208, Me.MessageManager.GetMessage(289, Me.MessageManager.GetMessage(237))), Me.shtServerSetting.RowHeaders.Item(0, i + 1).Caption))
            End If

            ' IP
            If Not System.Net.IPAddress.TryParse(setting.IPAddress, Nothing) Then
                Me.SetSheetFocus(2, i + 1, Me.shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, i + 1).Caption, Me.shtServerSetting.ColumnHeaders.Item(2).Caption))
            End If

            ' サブネットマスク
            If Not System.Net.IPAddress.TryParse(setting.SubnetMask, Nothing) Then
                Me.SetSheetFocus(3, i + 1, Me.shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, i + 1).Caption, Me.shtServerSetting.ColumnHeaders.Item(3).Caption))
            End If

            ' デフォルトゲートウェイ
            If Not System.Net.IPAddress.TryParse(setting.DefaultGateway, Nothing) Then
                Me.SetSheetFocus(4, i + 1, Me.shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, i + 1).Caption, Me.shtServerSetting.ColumnHeaders.Item(4).Caption))
            End If

            ' 192.168.0 で始まるか
            Dim address As String = System.Net.IPAddress.Parse(setting.IPAddress).ToString()
            ' This uses the same prefix rule as the web server, applied to each gateway server's
            ' own IP address.
            If address.StartsWith("192.168.0") Then
                Me.SetSheetFocus(2, i + 1, Me.shtServerSetting)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(209), Me.shtServerSetting.RowHeaders.Item(0, i + 1).Caption, Me.shtServerSetting.ColumnHeaders.Item(2).Caption))
            End If

        Next

        ' ###########################################################################################
        ' シリアル I/F のチェック

        Dim serverSettings As New List(Of ServerSetting)
        ' In Gatway mode only the gateway servers' pulse channels are checked; in every other mode
        ' only the web server's are.
        If Me.Settings.SystemSetting.IntegrationServer <> Midarel.Permissions.Gatway Then
            ' Only ServerSettings(0) is added here, so no other entry of ServerSettings is walked
            ' by the pulse check.
            serverSettings.Add(Me.Settings.ServerSettings(0))
        Else
            serverSettings.AddRange(Me.Settings.GatawayServerSettings)
        End If
        ' serverIndex is the position in this local list, not a server number, and it doubles as
        ' the combo index when an error is found.
        For serverIndex As Integer = 0 To serverSettings.Count - 1

            Dim setting As ServerSetting = serverSettings(serverIndex)

            ' The interface loop is bounded by PulseCount rather than by the PulseInterface
            ' collection, so only the first PulseCount interfaces are examined.
            For row As Integer = 0 To setting.PulseCount - 1

                ' パルス仕様ごとに処理を繰り返す
                Dim iface As RelayInterface = setting.PulseInterface(row)
                ' Every channel is visited, but only those whose IOFunction is PulseOut are
                ' range-checked. Channels with any other function pass untouched.
                For col As Integer = 0 To iface.Channels.Length - 1
                    Dim pulseChannel As Channel = iface.Channels(col)

                    ' パルス出力の場合
                    If pulseChannel.IOFunction = IOFunctions.PulseOut Then
                        ' パルス定数が'0.1~'99.9の数字でなければエラー
                        If Not (pulseChannel.PulseConstants >= 0.1 AndAlso pulseChannel.PulseConstants <= 99.9) Then
                            ' serverIndex indexes the serverSettings list built above. The combo
                            ' is switched before the cell is focused so that the focus lands on
                            ' the reported server's sheet.
                            Me.cmbServer.SelectedIndex = serverIndex
                            ' Each pulse interface takes eight consecutive rows on the pulse
                            ' sheet, so interface row 2, channel 3 lands on sheet row 19.
                            Me.SetSheetFocus(1, row * 8 + col, Me.shtInterfaceSettingPulse)
                            Dim message As String = Me.MessageManager.GetMessage(222)
                            ' Message 222 is formatted with the server's MasterName, the 1-based
                            ' interface row and the channel name. For interface row 0 the user
                            ' sees 1.
                            message = String.Format(message, setting.MasterName, row + 1, pulseChannel.Name)
                            Throw New ApplicationException(message)
                        End If
                    End If

                Next

            Next

        Next


        ' ###########################################################################################
        ' 室外機

        ' 室外機シートのチェック
        Dim outdoorSheet As New OutdoorSheets(Me.shtOutdoor, Me.Settings)

        ' The outdoor sheet's own Check runs before the count and per-row checks below.
        outdoorSheet.Check()

        ' 台数オーバーでないかのチェック
        Dim totalCount As Integer = Me.shtOutdoor.MaxRows
        ' The total starts from the number of rows on the outdoor sheet and adds the GetOtherList
        ' count for zone numbers 0 through 8. For instance, 40 sheet rows plus 2 entries in each
        ' of the nine zones gives 58.
        For zoneNo As Integer = 0 To 8
            totalCount += Me.Settings.ZoneSetting.GetOtherList(zoneNo).Count
        Next

        ' The test is strictly greater, so a total equal to OutdoorMaxUnit is allowed. The limit
        ' is passed as an object so that GetMessage can place it in the text.
        If totalCount > OutdoorMaxUnit Then
            Me.SetSheetFocus(0, 0, Me.shtOutdoor)
            Throw New ApplicationException(Me.MessageManager.GetMessage(248, CObj(OutdoorMaxUnit)))
        End If

        ' 入力されている室外機の属性をチェックする
        For rowIndex As Integer = 0 To Me.shtOutdoor.MaxRows - 1
            ' Tagがない場合(読込時にエラーになった行など）はチェックを行わない
            If TypeOf Me.shtOutdoor.Rows(rowIndex).Tag Is OutdoorSetting Then

                ' Rows whose Tag holds an OutdoorSetting are validated from that object rather
                ' than from the cell text.
                Dim outdoor As OutdoorSetting = DirectCast(Me.shtOutdoor.Rows(rowIndex).Tag, OutdoorSetting)

                ' 一体管理形式の場合
                If Me.Settings.SystemSetting.IntegrationServer <> Midarel.Permissions.Disable AndAlso outdoor.Server = 0 Then
                    ' サーバ0B指定無し
                    Me.SetSheetFocus(0, rowIndex, Me.shtOutdoor)
                    ' A server of 0 is an error only while IntegrationServer is not Disable. With
                    ' integration disabled, an outdoor unit may have no server.
                    Throw New ApplicationException(Me.MessageManager.GetMessage(232))
                End If

                ' インターフェース
                If outdoor.InterfaceNo = 0 Then
                    ' Zero in InterfaceNo, and in LineAddress below, is treated as not entered.
                    ' Column 1 is the interface and column 2 the address, and message 229 is
                    ' shared with the indoor address check.
                    Me.SetSheetFocus(1, rowIndex, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(233))
                End If

                ' アドレス数値０
                If outdoor.LineAddress = 0 Then
                    Me.SetSheetFocus(2, rowIndex, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(229))
                End If

                ' 機器データベースとの照合
                ' 容量
                Dim capacity As Midarel.Entity.OutdoorCapacity = Parameter.EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
                ' The unit type and capacity number must exist in the equipment database. Nothing
                ' from the lookup means the combination is unknown.
                If capacity Is Nothing Then
                    ' Column 4 is focused when the unit type and capacity number combination is
                    ' unknown.
                    Me.SetSheetFocus(4, rowIndex, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(284))
                End If

                ' 同一室外機チェック
                For Each outdoorInside As OutdoorSetting In Me.Settings.OutdoorSettings
                    ' Only the row's own object is skipped, by reference, so two distinct settings
                    ' holding identical values still match each other.
                    If Object.ReferenceEquals(outdoorInside, outdoor) Then
                        Continue For
                    End If

                    ' 比較対象の室外機にはサーバー0、サーバー0B、I/Fチャンネル、アドレスが一致するものが存在しない
                    If outdoorInside.Server = outdoor.Server _
                        AndAlso outdoorInside.InterfaceNo = outdoor.InterfaceNo _
                        AndAlso outdoorInside.LineAddress = outdoor.LineAddress Then

                        ' 同一の室外機が登録されている。
                        Me.SetSheetFocus(0, rowIndex, Me.shtOutdoor)
                        ' The duplicate key is server, interface number and line address only.
                        ' Rows are walked in sheet order, so the first row that has any match is
                        ' the one focused.
                        Throw New ApplicationException(Me.MessageManager.GetMessage(234))
                    End If
                Next
                
            End If
        Next


        ' ###########################################################################################
        ' 室内機

        ' 入力された室内機の情報をチェック

        Dim indoorCount As Integer = Me.Settings.ZoneSetting.GetIndoorList().Count

        ' The declared indoor unit count must equal the number of entered units exactly. Too few
        ' entered gives message 221 and too many gives 220, and both focus row 6 of the system
        ' sheet.
        If Me.Settings.SystemSetting.IndoorUnitCount < indoorCount Then
            Me.SetSheetFocus(0, 6, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage(220))
        ElseIf Me.Settings.SystemSetting.IndoorUnitCount > indoorCount Then
            ' 入力された台数が設定よりも小さい場合は、エラーとする。
            Me.SetSheetFocus(0, 6, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage(221))
        End If

        ' The flag starts False and is set to True inside the indoor loops below. It raises no
        ' error itself; it only triggers the confirmation prompt at the very end, after every
        ' other check has passed.
        Dim existsUnkoutsuusen As Boolean
        ' サーバーにグラデュテスターが256台を超えて接続されていないか
        For Each targetServer As ServerSetting In Me.Settings.ServerSettings
            ' サーバに接続されたグラデュテスターが256台を超えて接続されていたらエラー
            Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(targetServer.No)
            ' Limits are 256 indoor units per server and 64 per TcsNet interface, counted across
            ' all zones.
            If indoorList.Count > IndoorMaxUnitToServer Then
                ' Only the indoor tab is selected here, because the error concerns a whole server
                ' rather than a single cell.
                Me.tabSetting.SelectTab(Me.IndoorTabPage)
                ' Message 249 receives the limit and the server's MasterName. Units are gathered
                ' by targetServer.No through GetIndoorListToServer, so units in any zone count
                ' against the same server.
                Throw New ApplicationException(Me.MessageManager.GetMessage(249, CObj(IndoorMaxUnitToServer), targetServer.MasterName))
            End If

            ' 接続されたグラデュテスターが64台を超えて接続されていたらエラー
            For i As Integer = 0 To targetServer.TcsNetCount - 1
                ' Each TcsNet interface, up to TcsNetCount, is counted by server number plus
                ' interface number. For example, 65 units on interface 2 of one server throw
                ' message 250, naming that server and interface 2.
                Dim netInterface As RelayInterface = targetServer.TcsNetInterface(i)
                indoorList = Me.Settings.ZoneSetting.GetindoorListToInterface(targetServer.No, netInterface.InterfaceNo)
                If indoorList.Count > 64 Then
                    Me.tabSetting.SelectTab(Me.IndoorTabPage)
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(250), targetServer.MasterName, netInterface.InterfaceNo))
                End If
            Next
        Next

        ' Zones are walked in GetZoneList order and units within a zone in list order, so the
        ' first failing unit of the first failing zone is reported.
        For Each zone As ZoneComposite In Me.Settings.ZoneSetting.GetZoneList()

            ' ゾーンにチェック
            ' ゾーン名称に使用できない文字が含まれていないかチェックします。
            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, zone.Name, Me.Settings.SystemType) Then
                ' For a zone name error, SetZoneFocus is followed by a tab switch. The unit checks
                ' below instead call SetZoneFocus before SetSheetFocus and do not switch tab.
                Me.SetZoneFocus(zone)
                Me.tabSetting.SelectTab(Me.IndoorTabPage)
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(213), zone.Name))
            End If ' ゾーン

            ' indoorIndex is used as the row of shtIndoor, so this list must follow the sheet's
            ' row order once SetZoneFocus has shown the zone.
            Dim indoorSettings As List(Of IndoorSetting) = zone.GetIndoorList(False)

            ' 室内機アドレスの重複チェック
            Dim sameZoneUnit As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()

            ' Each unit is tested in a fixed column order: server (0), interface (1), address (3),
            ' controller model number (4), model name (7) and unit name (8). The connection,
            ' capacity and duplicate checks follow.
            For indoorIndex As Integer = 0 To indoorSettings.Count - 1

                ' The location text built next starts with a line break, so the full path from
                ' GetFullPath appears on its own line beneath the message.
                Dim indoor As IndoorSetting = indoorSettings(indoorIndex)

                ' 詳しい場所情報を作成
                Dim locationString As String = String.Concat(vbNewLine, Me.Settings.ZoneSetting.GetFullPath(indoor))

                ' ###########################################################################################
                ' 機器情報の入力チェック

                ' サーバー
                If Me.Settings.SystemSetting.IntegrationServer <> Midarel.Permissions.Disable AndAlso indoor.Server = 0 Then
                    ' サーバ指定が無い場合
                    Me.SetZoneFocus(zone)
                    ' SetZoneFocus runs first so that shtIndoor shows this zone's units before the
                    ' row is focused.
                    Me.SetSheetFocus(0, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(227) & locationString)
                End If

                ' インターフェース                
                If indoor.InterfaceNo = 0 Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(1, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(228) & locationString)
                End If

                ' アドレス
                If indoor.LineAddress = 0 Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(3, indoorIndex, Me.shtIndoor)
                    ' Zero stands for an unset address and is reported with the same message 229
                    ' as outdoor units. A ModelNo of 0 below is treated the same way for the
                    ' controller.
                    Throw New ApplicationException(Me.MessageManager.GetMessage(229) & locationString)
                End If

                ' コントローラー
                If indoor.ModelNo = 0 Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(4, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(230) & locationString)
                End If

                ' 機種名称
                If String.IsNullOrEmpty(indoor.ModelName) Then
                    ' IsNullOrEmpty rejects both Nothing and an empty model name. A non-empty name
                    ' then goes on to the exclusion-character check.
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(215) & locationString)
                End If

                ' 機種名称に使用できない文字が含まれていないかチェックします。
                If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, indoor.ModelName, Me.Settings.SystemType) Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                    ' Message 208 takes the caption of column 7 as its field name, so the header
                    ' text is what the user reads.
                    Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.shtIndoor.ColumnHeaders.Item(7).Caption) & locationString)
                End If

                ' 室内機名称
                If String.IsNullOrEmpty(indoor.UnitName) Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(8, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(217) & locationString)
                End If

                ' 室内機名称に使用できない文字が含まれていないかチェックします。
                If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, indoor.UnitName, Me.Settings.SystemType) Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(8, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.shtIndoor.ColumnHeaders.Item(8).Caption) & locationString)
                End If

                ' 室内機室外機の室外機連動対応確認
                ' マルチ指定の場合はチェック
                If indoor.IsMulti Then
                    ' 接続されている室外機の機種に室内機が対応していない場合はエラー
                    Dim connectedOutdoor As OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                    ' Only units marked IsMulti need a connected outdoor setting. A Nothing result
                    ' focuses the server column and reports message 219.
                    If connectedOutdoor Is Nothing Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(0, indoorIndex, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(219) & locationString)
                    End If

                    ' 対応する室内機の機能とマッチングさせる
                    Dim indoorData As Midarel.Entity.IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)
                    ' Bitmask test: the indoor unit's UnitType must contain every bit of the
                    ' connected outdoor UnitType. For example, outdoor 6 with indoor 7 gives 6 And
                    ' 7 = 6 and passes, while indoor 5 gives 4 and fails. When no indoor capacity
                    ' entry is found, this test is skipped and the capacity check below rejects
                    ' the unit instead.
                    If indoorData IsNot Nothing AndAlso (indoorData.UnitType And connectedOutdoor.UnitType) <> connectedOutdoor.UnitType Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)

                        ' The two model lookups only build the text for message 241. That message
                        ' takes the outdoor model name, the outdoor ModelName, the indoor model
                        ' name and the indoor ModelName, in that order.
                        Dim indoorModelData As Midarel.Entity.IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(CType(indoor.ModelType, Integer))
                        Dim outdoorModelData As Midarel.Entity.OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(CType(connectedOutdoor.UnitType, Integer))
                        ' When a model lookup returns Nothing, the raw type number is shown in the
                        ' message instead of the model name.
                        Throw New ApplicationException(Me.MessageManager.GetMessage(241, _
                            If(outdoorModelData IsNot Nothing, outdoorModelData.Name, connectedOutdoor.UnitType.ToString()), connectedOutdoor.ModelName, _
                            If(indoorModelData IsNot Nothing, indoorModelData.Name, indoor.ModelType.ToString()), indoor.ModelName))
                    End If
                End If

                ' 機器データベースとの照合
                ' 容量
                Dim capacity As Midarel.Entity.IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                ' Every indoor unit, multi or not, must have a capacity entry. Message 284 is not
                ' followed by locationString, so the zone path is not shown for this error.
                If capacity Is Nothing Then
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(7, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(284))
                End If

                ' 同一室内機チェック
                Dim familyIndex As Integer = 1
                ' sameZoneUnit comes from Settings.ZoneSetting.GetIndoorList() rather than from
                ' the current zone, and it is fetched again for each zone. Each unit is therefore
                ' compared with every unit in that list.
                For Each sameIndoor As IndoorSetting In sameZoneUnit

                    ' 自分自身は比較しない
                    If Object.ReferenceEquals(sameIndoor, indoor) Then
                        ' As in the outdoor check, two separate objects holding the same values
                        ' still match.
                        Continue For
                    End If

                    ' 比較対象の室内機にはサーバー、インターフェース、CH、アドレスが一致するものが存在しない
                    If indoor.Server = sameIndoor.Server _
                        AndAlso indoor.InterfaceNo = sameIndoor.InterfaceNo _
                        AndAlso indoor.LineAddress = sameIndoor.LineAddress Then

                        ' 同じモデルナンバーの場合
                        If indoor.ModelNo = sameIndoor.ModelNo Then
                            ' 同一の室内機が登録されている。
                            Me.SetZoneFocus(zone)
                            ' An identical unit is already registered at this address.
                            Me.SetSheetFocus(4, indoorIndex, Me.shtIndoor)
                            ' Same server, interface and address with the same ModelNo is a
                            ' duplicate. With a different ModelNo the units may share the address,
                            ' unless one is multi and the other custom.
                            Throw New ApplicationException(Me.MessageManager.GetMessage(235))
                        End If

                        ' マルチ-カスタムの場合チェック
                        If (indoor.IsMulti AndAlso sameIndoor.IsCustom) _
                            OrElse (indoor.IsCustom AndAlso sameIndoor.IsMulti) Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(1, indoorIndex, Me.shtIndoor)
                            ' The multi/custom conflict is tested in both directions, so it fails
                            ' on whichever of the two units is reached first.
                            Throw New ApplicationException(Me.MessageManager.GetMessage(281))
                        End If
                    End If

                    ' 親ユニットの数をカウント（親ファミリーIDと同一のデバイスの数を数える。
                    If indoor.IsParent AndAlso indoor.ModelID = sameIndoor.ParentID Then
                        ' familyIndex starts at 1 for the unit itself and grows only when the unit
                        ' IsParent. Each other unit whose ParentID equals this unit's ModelID adds
                        ' one, so a parent with three such children ends at 4.
                        familyIndex += 1
                    End If

                    ' 未接続ファミリーが含まれている場合は見知
                    If Not existsUnkoutsuusen Then
                        ' The two family lookups run for each compared unit until the first
                        ' mismatch is found. After that, the flag skips them for the rest of the
                        ' validation.
                        Dim children As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetFamilyGroup(sameIndoor)
                        Dim allChildren As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetFamilyGroupAll(sameIndoor)
                        ' A family counts as incomplete when GetFamilyGroup returns fewer or more
                        ' members than GetFamilyGroupAll.
                        If children.Count <> allChildren.Count Then
                            ' A mismatch is not an error; it only marks that the prompt with
                            ' message 279 must be shown at the end.
                            existsUnkoutsuusen = True
                        End If
                    End If

                Next

                ' ファミリーの数は最大数を超えていないか。
                If familyIndex > Utility.ConstUtility.GetMaxFamily() Then
                    ' The family size is compared only after all other units have been seen, and a
                    ' size equal to GetMaxFamily is allowed.
                    Me.SetZoneFocus(zone)
                    Me.SetSheetFocus(0, indoorIndex, Me.shtIndoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(246))
                End If

            Next ' 室内機

        Next

        ' ###########################################################################################
        ' レベル名称の確認

        ' レベルに使用できない文字が含まれていないかチェックします。
        For level As Integer = 0 To Me.Settings.LevelSetting.Levels.Length - 1
            ' The loop bound comes from Levels.Length, while each entry is read from Items by the
            ' same index.
            Dim lv As LevelEntity = Me.Settings.LevelSetting.Items(level)
            ' Message 213 is shared with the zone name error, but here its placeholder gets the
            ' 1-based level number rather than a name.
            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, lv.Name, Me.Settings.SystemType) Then
                ' The message reports the level by its 1-based position. No cell is focused for
                ' level errors.
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(213), level + 1))
            End If
        Next

        ' ###########################################################################################
        ' 最終確認

        If existsUnkoutsuusen Then
            ' This prompt is reached only when every check above has passed without throwing.
            Dim result As DialogResult = Me.MessageManager.Show(279, MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            ' Any result other than OK counts as a cancel.
            If result <> Windows.Forms.DialogResult.OK Then
                ' Cancelling throws OperationCanceledException instead of ApplicationException, so
                ' a caller can tell a user cancel apart from a validation error.
                Throw New OperationCanceledException()
            End If
        End If

    End Sub

#End Region

#End Region

End Class
