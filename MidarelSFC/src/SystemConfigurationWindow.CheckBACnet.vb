' Validates the configuration held in Settings, together with the window's sheets, before it is
' accepted: sheet-level Check calls first, then cross-record checks on servers, outdoor units,
' indoor units per zone, and finally the control sheets for the server types listed at the end.
' Each check that fails moves the focus to the offending cell, zone or tab and throws
' ApplicationException with a text from MessageManager, so the first failure ends the run and
' reaches the caller. Order matters: serial numbers are renumbered between the duplicate-serial
' passes, and the window stays disabled from the zone loop until the Finally block.
#Region " Imports "

Imports Midarel.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

#End Region

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " Constants "

#End Region

#Region " Controls "

#End Region

#Region "Methods"


    ''' <summary>
    ''' BACnet用のチェックを行う。
    ''' </summary>
    Private Sub CheckBACnet()

        ' There is no Catch, so every ApplicationException thrown below goes to the caller, and
        ' Finally re-enables the window whether the checks pass or fail, even when the failure
        ' comes before Enabled is ever set to False.
        Try
            ' Sheet-level checks run before any cross-record test, and an exception from one of
            ' them passes through unchanged.
            Dim shtSystemsheets As New SystemSheets(Me.shtSystem, Me.Settings)
            shtSystemsheets.Check()

            ' 排他文字参照
            If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, Me.Settings.SystemSetting.BuildingName, Me.Settings.SystemType) Then
                ' Focus is moved before throwing so the user lands on the field named in the
                ' message; SetSheetFocus takes column first, then row, then sheet.
                Me.SetSheetFocus(0, 0, Me.shtSystem)
                Throw New ApplicationException(Me.MessageManager.GetMessage(208, CType(Me.shtSystem, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0).Caption))
            End If

            ''システム設定チェック
            Dim shtServerSheets As New ServerSheets(shtServerSetting, Settings)
            shtServerSheets.Check()

            'インターフェース(アドレス)チェック
            Dim shtAddressSheet As New AddressSheets(shtInterfaceAddress, Settings)
            shtAddressSheet.Check()

            ' The gateways are indexed from 1 to GatewayCount, and a count of 0 skips the loop
            ' entirely.
            For i As Integer = 1 To Settings.SystemSetting.GatewayCount

                Dim server As ServerSetting = Settings.ServerSettings(i)

                ' 排他文字参照
                If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, server.Name, Me.Settings.SystemType) Then
                    Me.SetSheetFocus(0, 1, Me.shtServerSetting)
                    ' The message 208 template is built from messages 289 and 237, and then
                    ' String.Format fills it with the caption of server row header (0, 1).
                    Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(208, Me.MessageManager.GetMessage(289, Me.MessageManager.GetMessage(237))), CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0, 1).Caption))
                End If
                ' Only the Boolean result of TryParse is used, and the same dummy variable
                ' receives all three parses.
                Dim dummy As System.Net.IPAddress = Nothing
                ' IPAddress.TryParse accepts short or IPv6 forms such as "10", so this is only a
                ' syntax test; the stricter validity checks follow further down.
                If Not System.Net.IPAddress.TryParse(server.IPAddress, dummy) Then
                    Me.SetSheetFocus(2, 1, Me.shtServerSetting)
                    ' Message 209 receives the row caption plus message 259, then the caption of
                    ' column 2, so the user sees which server field failed.
                    Throw New ApplicationException(Me.MessageManager.GetMessage(209, String.Format("{0} {1}", CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0, 1).Caption, Me.MessageManager.GetMessage(259)), CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(2).Caption))
                End If
                If Not System.Net.IPAddress.TryParse(server.SubnetMask, dummy) Then
                    Me.SetSheetFocus(3, 1, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(209, String.Format("{0} {1}", CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0, 1).Caption, Me.MessageManager.GetMessage(259)), CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(3).Caption))
                End If
                ' The default gateway is optional: after the dots are removed, "" or "..." counts
                ' as blank and skips the parse. Otherwise it must parse like the address and mask.
                If (Not String.IsNullOrEmpty(server.DefaultGateway.Replace(".", ""))) AndAlso Not System.Net.IPAddress.TryParse(server.DefaultGateway, dummy) Then
                    Me.SetSheetFocus(4, 1, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(209, String.Format("{0} {1}", CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0, 1).Caption, Me.MessageManager.GetMessage(259)), CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(4).Caption))
                End If
                'IPアドレスエラーチェック
                If StringUtility.CheckValidIpAddress(server.IPAddress) = False Then
                    Me.SetSheetFocus(2, 1, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(218))
                End If

                'サブネットマスクエラーチェック
                If StringUtility.CheckValidSubnetMask(server.SubnetMask) = False Then
                    Me.SetSheetFocus(3, 1, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(209, String.Format("{0} {1}", CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0, 1).Caption, Me.MessageManager.GetMessage(259)), CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(3).Caption))
                End If

                ' The gateway is judged together with the address and mask, and only when it is
                ' not blank by the same dot-stripping test as above.
                If (Not String.IsNullOrEmpty(server.DefaultGateway.Replace(".", ""))) AndAlso (StringUtility.CheckValidDefaultGateway(server.IPAddress, server.SubnetMask, server.DefaultGateway) = False) Then
                    Me.SetSheetFocus(4, 1, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(209, String.Format("{0} {1}", CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(0, 1).Caption, Me.MessageManager.GetMessage(259)), CType(Me.shtServerSetting, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(4).Caption))
                End If

                ' An address in a private segment is rejected unless ServerType is exactly BACnet;
                ' the other BACnet variants still reject it.
                If StringUtility.CheckPrivateSegmentAddress(server.IPAddress) _
                    AndAlso Me.Settings.ServerType <> ServerTypes.BACnet Then
                    Me.SetSheetFocus(2, 1, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(266))
                End If

            Next

            '接続数チェック
            If SettingUtility.HasNoFunctionChannel(Settings) = True Then
                Throw New ApplicationException(Me.MessageManager.GetMessage(2001))
            End If

            ' リレーインターフェースチェック
            Dim shtInterfaceSheet As New DigitalIOSheets(shtInterfaceSettingDio, Me.Settings)
            ' Only the same-control-link test is run on the relay interface sheet, not a full
            ' Check.
            shtInterfaceSheet.CheckSameControlLinkFunction()

            Dim shtOutdoorSheet As New OutdoorSheets(shtOutdoor, Me.Settings)
            ' NumberingSerialNoMissing runs before Check and before the LocalSerialNo duplicate
            ' test below, so both see the sheet as it is after this call.
            shtOutdoorSheet.NumberingSerialNoMissing()
            shtOutdoorSheet.Check()

            ' The limit depends on the entry selected in cmbServer. For example, if MaxParentUnit
            ' returns 3 and four outdoor settings exist, message 248 reports 3.
            If Settings.OutdoorSettings.Count > shtOutdoorSheet.MaxParentUnit(Me.cmbServer.SelectedIndex) Then
                Me.SetSheetFocus(0, 0, Me.shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(248, shtOutdoorSheet.MaxParentUnit(Me.cmbServer.SelectedIndex)))
            End If

            'アドレス関連
            For i As Integer = 0 To Me.shtOutdoor.MaxRows - 1

                ' Rows whose Tag is not an OutdoorSetting are skipped, but i stays the sheet row
                ' index, so the focus and the i + 1 row number in messages match the visible row.
                If Not TypeOf (Me.shtOutdoor.Rows(i).Tag) Is OutdoorSetting Then
                    Continue For
                End If

                Dim outdoor As OutdoorSetting = CType(Me.shtOutdoor.Rows(i).Tag, OutdoorSetting)

                'インターフェース(必須)チェック
                If outdoor.InterfaceNo = 0 Then
                    Me.SetSheetFocus(1, i, shtOutdoor)
                    ' An InterfaceNo or LineAddress of 0 is treated as not entered.
                    Throw New ApplicationException(Me.MessageManager.GetMessage(214, shtOutdoor.ColumnHeaders(1).Caption, i + 1))
                End If

                'アドレス(必須)チェック
                If outdoor.LineAddress = 0 Then
                    Me.SetSheetFocus(2, i, shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(229))
                End If

                ' 排他文字参照
                If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, outdoor.UnitName, Me.Settings.SystemType) Then
                    Me.SetSheetFocus(5, i, Me.shtOutdoor)
                    ' The message combines the caption of column 5, the corner header caption and
                    ' the 1-based row number.
                    Throw New ApplicationException(Me.MessageManager.GetMessage(208, String.Format("{0} {1}{2}", CType(Me.shtOutdoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(5).Caption, CType(Me.shtOutdoor, GrapeCity.Win.ElTabelleSheet.Sheet).CornerHeaders(0, 0).Caption, CStr(i + 1))))
                End If

                ' Nothing means this unit type and capacity number pair is not in the equipment
                ' table.
                Dim unit As OutdoorCapacity = Parameter.EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
                If unit Is Nothing Then
                    Me.SetSheetFocus(4, i, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(284))
                End If

                'この室外は接続無し?
                Dim indoorList As List(Of IndoorSetting) = Settings.ZoneSetting.GetConnectedIndoorList(outdoor, False)
                ' An outdoor unit with no connected indoor units is rejected before any parent or
                ' multi test.
                If indoorList.Count = 0 Then
                    Me.SetSheetFocus(2, i, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(293))
                End If

                '全部子機?
                Dim flag As Boolean = True
                ' flag starts True and is cleared by any parent indoor unit, so message 244 is
                ' raised when every connected indoor is a non-parent. A multi outdoor unit fails
                ' at once on the first non-multi indoor, even before all parents are seen.
                For Each indoor As IndoorSetting In indoorList
                    If outdoor.IsMulti AndAlso Not indoor.IsMulti Then
                        Me.SetSheetFocus(2, i, Me.shtOutdoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(297))
                    End If
                    If indoor.IsParent Then
                        flag = False
                    End If
                Next
                If flag Then
                    Me.SetSheetFocus(2, i, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(244))
                End If

                '同じインターフェース・アドレスの室外機があるか探す
                For Each o As OutdoorSetting In Me.Settings.OutdoorSettings
                    ' ReferenceEquals skips the unit itself, so every other outdoor unit is
                    ' compared with it; the error is reported on the first sheet row that has a
                    ' duplicate.
                    If Object.ReferenceEquals(o, outdoor) Then
                    Else
                        ' Two outdoor units may not share server, interface and line address.
                        If o.Server = outdoor.Server AndAlso o.InterfaceNo = outdoor.InterfaceNo AndAlso o.LineAddress = outdoor.LineAddress Then
                            Me.SetSheetFocus(1, i, Me.shtOutdoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(234))
                        End If
                        ' LocalSerialNo must also be unique per server; unlike the indoor passes,
                        ' a value of 0 is not excluded here.
                        If o.Server = outdoor.Server AndAlso o.LocalSerialNo = outdoor.LocalSerialNo Then
                            Me.SetSheetFocus(9, i, Me.shtOutdoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(292))
                        End If
                    End If
                Next

            Next

            Dim shtIndoorSheet As IndoorSheets = Nothing

            'system
            '室内機　台数とシートの件数をチェックする
            If Me.Settings.ServerType <> ServerTypes.BACnet Then

                ' Only for non-BACnet server types, the declared IndoorUnitCount must equal the
                ' counted total exactly. For example, declared 10 with 12 counted gives 220, and
                ' declared 12 with 10 counted gives 221.
                Dim indoorCount As Integer = SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetIndoorList())

                If Me.Settings.SystemSetting.IndoorUnitCount < indoorCount Then
                    Me.SetSheetFocus(0, 6, Me.shtSystem)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(220))
                End If

                If Me.Settings.SystemSetting.IndoorUnitCount > indoorCount Then
                    Me.SetSheetFocus(0, 6, Me.shtSystem)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(221))
                End If

            End If

            'Server
            shtIndoorSheet = Nothing

            'サーバー毎に64台あるか
            For i As Integer = 1 To Me.Settings.SystemSetting.GatewayCount

                ' Each server's counted indoor units are limited by GetMaxIndoor(Settings), and
                ' only the indoor tab is selected, not a cell.
                Dim serverSetting As ServerSetting = Settings.ServerSettings(i)

                Dim indoorCount As Integer = SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetIndoorListToServer(serverSetting.No))

                If indoorCount > ConstUtility.GetMaxIndoor(Me.Settings) Then
                    Me.tabSetting.SelectTab(Me.IndoorTabPage)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(249, ConstUtility.GetMaxIndoor(Me.Settings), serverSetting.MasterName))
                End If

                ' Each TcsNet interface of the server is limited to a fixed 64 counted indoor
                ' units; message 250 is filled by String.Format with the server's master name and
                ' the interface number.
                For j As Integer = 0 To serverSetting.TcsNetCount - 1
                    Dim inter As RelayInterface = serverSetting.TcsNetInterface(j)
                    If 64 < SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetindoorListToInterface(serverSetting.No, inter.InterfaceNo)) Then
                        Me.tabSetting.SelectTab(Me.IndoorTabPage)
                        Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(250), serverSetting.MasterName, inter.InterfaceNo))
                    End If
                Next

            Next

            ' The window is disabled for the zone loop, which calls Application.DoEvents, so
            ' pumped events do not process user input in the middle of validation; Finally
            ' restores it.
            Enabled = False

            'Indoor
            For Each zone As ZoneComposite In Settings.ZoneSetting.GetZoneList()

                ' 排他文字参照
                If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, zone.Name, Me.Settings.SystemType) Then
                    Me.SetZoneFocus(zone)
                    Me.tabSetting.SelectTab(Me.IndoorTabPage)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(213, zone.Name))
                End If

                ' indoorList holds only this zone's units, while allIndoorList holds every indoor
                ' unit and is fetched again for each zone. The position i in indoorList is used as
                ' the shtIndoor row after SetZoneFocus.
                Dim indoorList As List(Of IndoorSetting) = zone.GetIndoorList(False)
                Dim allIndoorList As List(Of IndoorSetting) = Settings.ZoneSetting.GetIndoorList()

                For i As Integer = 0 To indoorList.Count - 1
                    Dim indoor As IndoorSetting = indoorList(i)

                    'インターフェース(必須)チェック
                    If indoor.InterfaceNo = 0 Then
                        ' The required fields are tested in the order interface, line address,
                        ' model number, model name and unit name; each gives message 214 with the
                        ' column caption and the 1-based row.
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(1, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(214, Me.shtIndoor.ColumnHeaders(1).Caption, i + 1))
                    End If

                    'アドレス(必須)チェック
                    If indoor.LineAddress = 0 Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(3, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(214, Me.shtIndoor.ColumnHeaders(3).Caption, i + 1))
                    End If

                    'モデル(必須)チェック
                    If indoor.ModelNo = 0 Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(4, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(214, Me.shtIndoor.ColumnHeaders(4).Caption, i + 1))
                    End If

                    ' ユニット名の空チェック
                    If (String.IsNullOrEmpty(indoor.ModelName)) Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(7, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(214, Me.shtIndoor.ColumnHeaders(7).Caption, i + 1))
                    End If

                    ' 排他文字参照
                    If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, indoor.ModelName, Me.Settings.SystemType) Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(7, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.shtIndoor.ColumnHeaders(7).Caption))
                    End If

                    ' 機器名称の空チェック
                    If (String.IsNullOrEmpty(indoor.UnitName)) Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(8, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(214, Me.shtIndoor.ColumnHeaders(8).Caption, i + 1))
                    End If

                    ' 排他文字参照
                    If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, indoor.UnitName, Me.Settings.SystemType) Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(8, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.shtIndoor.ColumnHeaders(8).Caption))
                    End If

                    ' A multi indoor unit needs a connected outdoor unit and a known capacity
                    ' before type compatibility can be tested.
                    If indoor.IsMulti Then

                        Dim outdoor As OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)

                        If outdoor Is Nothing Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(1, i, Me.shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(219))
                        End If

                        Dim indoorCapacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)

                        If indoorCapacity Is Nothing Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(7, i, Me.shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(284))
                        End If

                        ' Every bit of the outdoor UnitType must also be set in the indoor
                        ' capacity's UnitType. For example, outdoor 4 with indoor 6 gives 6 And 4
                        ' = 4, which passes, while indoor 3 gives 3 And 4 = 0, which fails.
                        If Not ((indoorCapacity.UnitType And outdoor.UnitType) = outdoor.UnitType) Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(7, i, Me.shtIndoor)
                            Dim im As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(CInt(indoor.ModelType))
                            Dim om As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(CInt(outdoor.UnitType))
                            ' Model names are shown when they are found, and otherwise the numeric
                            ' type is shown as text.
                            Throw New ApplicationException(Me.MessageManager.GetMessage(241, If(om IsNot Nothing, om.Name, outdoor.UnitType.ToString), outdoor.ModelName, If(im IsNot Nothing, im.Name, indoor.ModelType.ToString), indoor.ModelName))
                        End If

                    End If

                    '室内機ユニット選択チェック
                    Dim indoorCapacityCheckCapacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)

                    ' The capacity lookup is repeated here so that non-multi indoor units are also
                    ' checked.
                    If indoorCapacityCheckCapacity Is Nothing Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(7, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(284))
                    End If

                    'この室内はFamily？
                    Dim family As Integer = 1
                    ' family starts at 1 for the unit itself and grows by one for each other unit
                    ' whose ParentID equals this parent's ModelID. For example, a parent with 3
                    ' children gives 4, which is compared with GetMaxFamily.
                    For Each i2 As IndoorSetting In allIndoorList
                        If Object.ReferenceEquals(i2, indoor) Then
                        Else
                            ' Duplicate central addresses are checked only when the option is on,
                            ' between two parents on the same server and interface, and only when
                            ' both addresses are above 0, so 0 counts as unset.
                            If Settings.OptionSetting.CentralAddresCheck AndAlso _
                                    indoor.Server = i2.Server AndAlso _
                                    indoor.InterfaceNo = i2.InterfaceNo AndAlso _
                                    indoor.IsParent AndAlso _
                                    i2.IsParent AndAlso _
                                    indoor.CentralAddress > 0 AndAlso _
                                    i2.CentralAddress > 0 AndAlso _
                                    indoor.CentralAddress = i2.CentralAddress Then
                                Me.SetZoneFocus(zone)
                                Me.SetSheetFocus(2, i, Me.shtIndoor)
                                Throw New ApplicationException(Me.MessageManager.GetMessage(278))
                            ElseIf indoor.Server = i2.Server AndAlso indoor.InterfaceNo = i2.InterfaceNo AndAlso indoor.LineAddress = i2.LineAddress Then
                                If indoor.ModelNo = i2.ModelNo Then
                                    Me.SetZoneFocus(zone)
                                    Me.SetSheetFocus(4, i, Me.shtIndoor)
                                    Throw New ApplicationException(Me.MessageManager.GetMessage(235))
                                ElseIf (indoor.IsMulti AndAlso i2.IsCustom) OrElse (indoor.IsCustom AndAlso i2.IsMulti) Then
                                    Me.SetZoneFocus(zone)
                                    Me.SetSheetFocus(1, i, Me.shtIndoor)
                                    Throw New ApplicationException(Me.MessageManager.GetMessage(281))
                                End If
                            End If
                            ' Family counting runs for every other unit that reaches this point,
                            ' whatever the address branches above did, because those branches
                            ' either throw or fall through.
                            If indoor.IsParent AndAlso indoor.ModelID = i2.ParentID Then
                                family += 1
                            End If
                        End If
                    Next

                    If family > ConstUtility.GetMaxFamily() Then
                        Me.SetZoneFocus(zone)
                        Me.SetSheetFocus(6, i, Me.shtIndoor)
                        Throw New ApplicationException(Me.MessageManager.GetMessage(246))
                    End If
                    ' Events are pumped at rows 0, 64, 128 and so on, so a long zone keeps the
                    ' disabled window repainting.
                    If i Mod 64 = 0 Then
                        Application.DoEvents()
                    End If

                Next

                'シートの何行目か
                For i As Integer = 0 To indoorList.Count - 1
                    ' This pass runs before renumbering: a LocalSerialNo of 0 is skipped on both
                    ' sides, and only two parents with the same server and serial give 294 at
                    ' column 19.
                    Dim indoor1 As IndoorSetting = indoorList(i)
                    '内部シリアル(必須)チェック
                    If indoor1.LocalSerialNo = 0 Then
                        Continue For
                    End If
                    For Each indoor2 As IndoorSetting In allIndoorList
                        If indoor1.Equals(indoor2) Then
                            ' 同じ
                        ElseIf indoor2.LocalSerialNo = 0 Then
                        ElseIf indoor1.IsParent Then
                            If Not indoor2.IsParent Then
                                Continue For
                            ElseIf indoor1.Server = indoor2.Server AndAlso indoor1.LocalSerialNo = indoor2.LocalSerialNo Then
                                Me.SetZoneFocus(zone)
                                Me.SetSheetFocus(19, i, Me.shtIndoor)
                                Throw New ApplicationException(Me.MessageManager.GetMessage(294))
                            End If
                        End If
                    Next
                Next

                ' A fresh IndoorSheets is built for each zone, so clearing and renumbering act on
                ' the zone now shown in shtIndoor.
                shtIndoorSheet = New IndoorSheets(Me.shtIndoor, Me.Settings, Nothing)

                ' The listed server types keep their entered serial numbers; every other type has
                ' them cleared first, so numbering then assigns all of them.
                Select Case Settings.ServerType
                    Case ServerTypes.BACnet, ServerTypes.S_BACnet, ServerTypes.G_BACnet, ServerTypes.M_BACnet, ServerDisplayRowCM
                    Case Else
                        shtIndoorSheet.ClearSerialNo()
                End Select

                shtIndoorSheet.NumberingSerialNoMissing()

                ' This second pass sees the numbered serials. Two parents with the same server,
                ' interface, line address and serial give 294, while the same server and serial
                ' alone give 290. For example, serial 5 on two interfaces of server 1 gives 290.
                For row As Integer = 0 To indoorList.Count - 1
                    Dim indoor1 As IndoorSetting = indoorList(row)
                    For Each indoor2 As IndoorSetting In allIndoorList
                        If Object.ReferenceEquals(indoor1, indoor2) Then
                            ' 同じとき
                        ElseIf indoor1.Server = indoor2.Server AndAlso indoor1.InterfaceNo = indoor2.InterfaceNo AndAlso indoor1.LineAddress = indoor2.LineAddress AndAlso indoor1.IsParent AndAlso indoor2.IsParent AndAlso indoor1.LocalSerialNo = indoor2.LocalSerialNo Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(19, row, shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(294))
                        ElseIf indoor1.IsParent AndAlso indoor2.IsParent AndAlso (indoor1.Server = indoor2.Server) AndAlso (indoor1.LocalSerialNo = indoor2.LocalSerialNo) Then
                            Me.SetZoneFocus(zone)
                            Me.SetSheetFocus(19, row, shtIndoor)
                            Throw New ApplicationException(Me.MessageManager.GetMessage(290))
                        End If
                    Next
                Next
            Next

            ' The control link, object, partner, foreign device and per-indoor control sheets are
            ' checked only for the listed server types, after every zone has passed.
            Select Case Me.Settings.ServerType
                Case ServerTypes.BACnet, ServerTypes.S_BACnet, ServerTypes.G_BACnet, ServerTypes.M_BACnet, ServerDisplayRowCM
                    Dim shtLinkSheet As ControlLinkSheets = New ControlLinkSheets(Me.ControlLinkSheet, Me.Settings)
                    shtLinkSheet.Check()
                    Dim shtObjectSheet As ControlObjectSheets = New ControlObjectSheets(Me.ControlObjectSheet, Me.Settings)
                    shtObjectSheet.Check()
                    Dim shtPartnerSheet As ControlPartnerSheets = New ControlPartnerSheets(Me.ControlPartnerSheet, Me.Settings)
                    shtPartnerSheet.Check()
                    Dim shtForeignSheet As ControlForeignDeviceSheets = New ControlForeignDeviceSheets(Me.ControlForeignDeviceSheet, Me.Settings)
                    shtForeignSheet.Check()
                    ' A separate ControlIndoorSheets wrapper is checked for each sheet in
                    ' ControlIndoorSheets.
                    For Each shtControlIndoor As SettingSheet In Me.ControlIndoorSheets
                        Dim shtSheet As ControlIndoorSheets = New ControlIndoorSheets(shtControlIndoor, Me.Settings)
                        shtSheet.Check()
                    Next

            End Select


        Finally

            ' The window is re-enabled here after success or after any exception.
            Enabled = True

        End Try

    End Sub

#End Region

End Class
