' Re-lays out the system configuration window's sheets after the system model changes. It clears
' fire-alarm channel assignments that no longer match a gateway channel, rewrites header captions
' by system and server type, and tightens input maximums. It also rebuilds the demand, BACnet
' control-communication and indoor control sheets, and rearranges the interface settings panel and
' the zone captions. Each method reads the shared Settings object and writes to the window's sheet
' controls, usually through short-lived helper objects from the Sheets namespace built around one
' sheet and Settings. Sheets that are refilled are bracketed by BeginOperation and EndOperation in
' Try/Finally, so EndOperation runs even when a step throws. ChangeControlIndoorSheets acts only
' while _isChangeControlIndoor is set and clears it at the end, and _dioColumnBaseWidths keeps DIO
' column widths captured on first use.
Imports PSC.Framework.Common
Imports PSC.Framework.Net
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.ElTabelle
Imports PSC.Framework.Globalization.Localizer
Imports Midarel.Components
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility
Imports Midarel.Entity
Imports Midarel.SFC.Sheets

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

    ' DIO信号列(0,1)の元の幅
    Private _dioColumnBaseWidths As Integer() = Nothing

    ''' <summary>
    ''' 切り替えたシステムのモデルに合わせて、チャンネル項目を切り替える
    ''' </summary>
    Private Sub ChangeChannelItemBACnet()
        ' The gateway settings are copied into a local list so that each gateway gets a zero-based
        ' index, idxSrv, which feeds the channel number formula below.
        Dim gateways As New List(Of ServerSetting)
        gateways.AddRange(Settings.GatawayServerSettings)
        ' An indoor unit keeps its FireAlarmChannel only if some gateway channel with that
        ' computed number is configured as FireAlarm. Otherwise it is reset to 0 below, which also
        ' happens to every indoor unit when there are no gateways.
        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
            Dim isUsed As Boolean = False
            For idxSrv As Integer = 0 To gateways.Count - 1 Step 1
                Dim gateway As ServerSetting = gateways(idxSrv)
                For idxDIO As Integer = 0 To gateway.DigitalIOCount - 1 Step 1
                    For idxChannel As Integer = 0 To gateway.DigitalIOInterface(idxDIO).Channels.Length - 1 Step 1
                        ' The numbering assumes 4 DIO slots per gateway and 8 channels per slot.
                        ' For example, gateway index 1, DIO index 2 and channel index 5 give
                        ' (1*4+2)*8+5+1 = 54.
                        Dim channel As Channel = gateway.DigitalIOInterface(idxDIO).Channels(idxChannel)
                        ' チャンネル番号を算出
                        Dim channelNo As Integer = (idxSrv * 4 + idxDIO) * 8 + idxChannel + 1
                        If isUsed = False AndAlso channel.IOFunction = Midarel.IOFunctions.FireAlarm AndAlso indoor.FireAlarmChannel = channelNo Then
                            isUsed = True
                            ' Exit For leaves only the innermost channel loop, so the DIO and
                            ' gateway loops keep running. The isUsed = False test in the condition
                            ' stops any later match from having an effect.
                            Exit For
                        End If
                    Next
                Next
            Next
            ' This is reached when no gateway channel matched, so the assignment is dropped from
            ' the settings themselves, not just from the display.
            If isUsed = False Then
                indoor.FireAlarmChannel = 0
            End If
        Next
        ' The channel items can only be refreshed against a zone composite, so this runs only when
        ' the selected zone tree node carries one. Each row of shtIndoor is then passed to
        ' ChangeChannelItem in turn.
        If TypeOf Me.ZoneTreeView.SelectedNode.Tag Is ZoneComposite Then
            Dim zcComposite As ZoneComposite = CType(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
            Dim indoorSheets As New SFC.Sheets.IndoorSheets(shtIndoor, Settings, zcComposite)
            For idxRow As Integer = 0 To Me.shtIndoor.MaxRows - 1 Step 1
                indoorSheets.ChangeChannelItem(idxRow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' システム読み替えたシステムのモデルに合わせて、表示行ヘッダーを切り替える
    ''' </summary>
    Private Sub ChangeDisplayHeader()
        ' systemName is computed once before the Select. It is used by the ConveniCon, BACnet,
        ' BACnetMSTP, BACnetIP and SmartMulti branches.
        Dim systemName As String = Midarel.SFC.Utility.SettingUtility.GetSystemName(Settings.SystemType, MessageManager)
        ' 変更された場合のみ、表示行ヘッダーを切り替える
        Select Case Settings.SystemType
            ' This early Return also skips every common caption update after the Select, so an
            ' unregistered system leaves all headers as they were.
            Case Midarel.SystemTypes.UnregisteredSystem
                ' 未登録なので何も表示しない
                Return
            ' This renames level 0 in the settings themselves. ChangeZoneNameTagCaption reads that
            ' name when it builds the zone combo box and column captions.
            Case Midarel.SystemTypes.MultiConDefault
                ' (最大)室名00からに変更
                Settings.LevelSetting.Levels(0).Name = MessageManager.GetMessage(IndoorMaxUnitToServer)

                ' アナログ番号の列ヘッダーをモデルに合わせて[（モデル）]に変更
                CType(Me.shtOutdoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)
                CType(Me.shtIndoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)

            Case Midarel.SystemTypes.InterConEx
                ' For InterConEx, L2 also relabels the demand outdoor sheet and L3 renames level
                ' 0. Any other server type goes straight to the outdoor and indoor header change
                ' shared by all InterConEx setups.
                Select Case Settings.ServerType
                    Case Midarel.ServerTypes.L2
                        ' アナログ番号の列ヘッダーをモデルに合わせて[（モデル）]に変更
                        CType(Me.DemandOutdoorSheet, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)

                        ' Row header 27 of shtSystem is given the same caption as row 26. The
                        ' SmartMulti branch does the same.
                        CType(Me.shtSystem, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(27).Caption = CType(Me.shtSystem, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(26).Caption
                    Case Midarel.ServerTypes.L3
                        '(最大)室名00からに変更
                        Settings.LevelSetting.Levels(0).Name = MessageManager.GetMessage(IndoorMaxUnitToServer)

                End Select
                ' アナログ番号の列ヘッダーをモデルに合わせて[（モデル）]に変更
                CType(Me.shtOutdoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)
                CType(Me.shtIndoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)

            ' All three ConveniCon branches set the same two captions: server setting row
            ' ServerDisplayRowCM and interface address row 430.
            Case Midarel.SystemTypes.ConveniConSuper, Midarel.SystemTypes.ConveniConSuperCity
                Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption = systemName
                Me.shtInterfaceAddress.RowHeaders(0, 430).Caption = systemName
            Case Midarel.SystemTypes.ConveniConSuperHP
                Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption = systemName
                Me.shtInterfaceAddress.RowHeaders(0, 430).Caption = systemName
            Case Midarel.SystemTypes.ConveniConBuilding
                Me.shtServerSetting.RowHeaders(0, ServerDisplayRowCM).Caption = systemName
                Me.shtInterfaceAddress.RowHeaders(0, 430).Caption = systemName
            Case Midarel.SystemTypes.BACnet
                Dim wIdx As Integer

                Me.shtServerSetting.RowHeaders(0, 1).Caption = systemName
                ' The row-header block starting at row 16 and bounded by InterfaceAddressEndRowBAC
                ' is merged, so the caption set on row 16 next spans the whole block.
                Me.shtInterfaceAddress.RowHeaders.Merge(New GrapeCity.Win.ElTabelleSheet.Range(0, 16, 1, InterfaceAddressEndRowBAC))
                Me.shtInterfaceAddress.RowHeaders(0, 16).Caption = systemName
                Me.shtInterfaceAddress.RowHeaders(0, 206).Caption = systemName
                ' DIO信号各列幅を調整
                If _dioColumnBaseWidths Is Nothing Then
                    ' Widths are read from the sheet only while the field is still Nothing, that
                    ' is, before this branch has ever reduced them.
                    _dioColumnBaseWidths = New Integer() {Me.shtInterfaceSettingDio.Columns(0).Width, Me.shtInterfaceSettingDio.Columns(1).Width}
                End If
                wIdx = _dioColumnBaseWidths(0)
                ' The width is reduced from the width first seen here, so every pass through
                ' this branch gives these columns the same result.
                Me.shtInterfaceSettingDio.Columns(0).Width = wIdx - 60
                ' For example, if the columns measured 200 and 150 when first captured, every
                ' BACnet pass sets them to 140 and 110, instead of shrinking them again each time.
                wIdx = _dioColumnBaseWidths(1)
                Me.shtInterfaceSettingDio.Columns(1).Width = wIdx - 40
                ' アナログ番号の列ヘッダーをモデルに合わせて[（モデル）]に変更
                CType(Me.shtOutdoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)
                CType(Me.shtIndoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)
            ' BACnetMSTP changes only the server setting caption. It leaves the indoor and outdoor
            ' column headers untouched.
            Case Midarel.SystemTypes.BACnetMSTP
                Me.shtServerSetting.RowHeaders(0, 1).Caption = systemName

            Case Midarel.SystemTypes.BACnetIP
                Me.shtServerSetting.RowHeaders(0, 1).Caption = systemName
                Me.shtInterfaceAddress.RowHeaders(0, 206).Caption = systemName

                ' アナログ番号の列ヘッダーをモデルに合わせて[（モデル）]に変更
                CType(Me.shtOutdoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)
                CType(Me.shtIndoor, GrapeCity.Win.ElTabelleSheet.Sheet).ColumnHeaders(1, 0).Caption = MessageManager.GetMessage(Messages.MultiConSettingModelAnalogNo)
            Case SystemTypes.SmartMulti
                CType(Me.shtSystem, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(27).Caption = CType(Me.shtSystem, GrapeCity.Win.ElTabelleSheet.Sheet).RowHeaders(26).Caption
                Me.shtServerSetting.RowHeaders(0, 1).Caption = systemName
        End Select
        ' From here on, captions are applied for every system type that got past the unregistered
        ' check above.
        Me.shtSystem.RowHeaders(0, 3).Caption = MessageManager.GetMessage(Messages.SystemNameItem, MessageManager.GetMessage(Messages.InterfaceAddressDisplayRoom))
        Me.shtSystem.RowHeaders(0, ServerDisplayRowCM).Caption = MessageManager.GetMessage(Messages.InterfaceAddressDisplay)
        Select Case Settings.SystemType
            ' Only the four ConveniCon types relabel row 4 of shtSystem.
            Case Midarel.SystemTypes.ConveniConSuper, Midarel.SystemTypes.ConveniConSuperCity, Midarel.SystemTypes.ConveniConSuperHP, Midarel.SystemTypes.ConveniConBuilding
                Me.shtSystem.RowHeaders(0, 4).Caption = MessageManager.GetMessage(Messages.ConveniConInterface)
        End Select
        ' MultiConDefault shows two labels joined by " / " in the corner header and uses the
        ' server location wording for column 7.
        If Settings.SystemType = SystemTypes.MultiConDefault Then
            Me.shtServerSetting.CornerHeaders(0, 0).Caption = String.Format("{0} / {1}", MessageManager.GetMessage(Messages.ServerItemName), MessageManager.GetMessage(Messages.InterfaceAddressDisplayRoom))
            Me.shtServerSetting.ColumnHeaders(7, 0).Caption = MessageManager.GetMessage(Messages.SystemNameItem, MessageManager.GetMessage(Messages.ServerLocation))
        Else
            Me.shtServerSetting.CornerHeaders(0, 0).Caption = MessageManager.GetMessage(Messages.ServerItemName)
            Me.shtServerSetting.ColumnHeaders(7, 0).Caption = MessageManager.GetMessage(Messages.SystemNameItem, MessageManager.GetMessage(Messages.SystemName))
            ' InterConEx with an L2 server overrides the column 7 caption just set, so it matches
            ' the MultiConDefault wording.
            If Settings.SystemType = SystemTypes.InterConEx AndAlso Settings.ServerType = ServerTypes.L2 Then
                Me.shtServerSetting.ColumnHeaders(7, 0).Caption = MessageManager.GetMessage(Messages.SystemNameItem, MessageManager.GetMessage(Messages.ServerLocation))
            End If
        End If
        Me.shtServerSetting.ColumnHeaders(5, 0).Caption = MessageManager.GetMessage(Messages.SystemNameItem, MessageManager.GetMessage(Messages.InterfaceAddressKind))
        Me.shtServerSetting.ColumnHeaders(6, 0).Caption = MessageManager.GetMessage(Messages.SystemNameItem, MessageManager.GetMessage(255))
        If Settings.SystemType = SystemTypes.MultiConDefault Then
            Me.shtInterfaceAddress.CornerHeaders(0, 0).Caption = String.Format("{0} / {1}", MessageManager.GetMessage(Messages.ServerItemName), MessageManager.GetMessage(Messages.InterfaceAddressDisplayRoom))
        Else
            Me.shtInterfaceAddress.CornerHeaders(0, 0).Caption = MessageManager.GetMessage(Messages.ServerItemName)
        End If
        ' The first two corner-header columns are merged so the caption set above spans them,
        ' leaving column 2 for the start address caption.
        Me.shtInterfaceAddress.CornerHeaders.Merge(New GrapeCity.Win.ElTabelleSheet.Range(0, 0, 1, 0, GrapeCity.Win.ElTabelleSheet.RangeStyle.Column))
        Me.shtInterfaceAddress.CornerHeaders(2, 0).Caption = MessageManager.GetMessage(Messages.StartAddress)
        ' The extra caption on row 172 for InterConEx lines up with the rows 172–202 whose maximum
        ' ChangeInputLimitValue sets to 8.
        If Settings.SystemType = SystemTypes.InterConEx Then
            Me.shtInterfaceAddress.RowHeaders(2, 172).Caption = MessageManager.GetMessage(268)
        ElseIf Settings.SystemType = SystemTypes.ConveniConSuper OrElse Settings.SystemType = SystemTypes.ConveniConSuperCity OrElse Settings.SystemType = SystemTypes.ConveniConSuperHP OrElse Settings.SystemType = SystemTypes.ConveniConBuilding Then
            Me.shtInterfaceAddress.RowHeaders(2, 430).Caption = MessageManager.GetMessage(272)
        End If
    End Sub

    ''' <summary>
    ''' 入力制限値変更
    ''' </summary>
    Private Sub ChangeInputLimitValue()
        ' An unregistered system gets no limit changes, and the BACnet limit update at the end is
        ' skipped with it.
        If Settings.SystemType = SystemTypes.UnregisteredSystem Then
            Return
        End If

        Dim systemSheets As New Sheets.SystemSheets(shtSystem, Settings)
        systemSheets.ChangeInputLimitValue()

        Dim serverSheets As New Sheets.ServerSheets(shtServerSetting, Settings)
        ' Korea with MultiConDefault caps column 7, row 9 at 31. Japan with MultiConDefault caps
        ' columns 6 and 7 on rows 10–13 at 4. Any other combination leaves the server sheet
        ' maximums as they are here.
        If Settings.CountryType = CountryTypes.Korea AndAlso Settings.SystemType = SystemTypes.MultiConDefault Then
            serverSheets.SetMaxValue(7, 9, 31)
        ElseIf Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.MultiConDefault Then
            For row As Integer = 10 To 13 Step 1
                serverSheets.SetMaxValue(6, row, 4)
                serverSheets.SetMaxValue(7, row, 4)
            Next
        End If

        Dim interfaceSheets As New Sheets.AddressSheets(shtInterfaceAddress, Settings)
        If Settings.SystemType = SystemTypes.InterConEx Then
            ' The range is inclusive, so 31 rows (172 through 202) of column 0 get a maximum of 8.
            For row As Integer = 172 To 202 Step 1
                interfaceSheets.SetMaxValue(0, row, 8)
            Next
        End If

        ' 最大室内機台数取得
        Dim maxInDoorUnit As Integer = ConstUtility.GetMaxIndoor(Settings)
        ' 新しいモデルで許容できる最大数値に変更する
        Dim indoorSheets As New Sheets.IndoorSheets(Me.shtIndoor, Settings, Nothing)
        ' Columns 6 and 19 of the indoor sheet are capped at the model's maximum indoor count. The
        ' helper is built with Nothing as its zone argument.
        indoorSheets.SetMaxValue(6, maxInDoorUnit)
        indoorSheets.SetMaxValue(19, maxInDoorUnit)

        ' BACnetの場合は別途入力制限値を更新する
        ChangeInputLimitValueBACnet()

    End Sub

    ''' <summary>
    ''' 現在選択されているシステムモデルに応じて室内機に設定可能な上限台数を変更する（BACnet用）
    ''' </summary>
    Private Sub ChangeInputLimitValueBACnet()
        ' Every non-BACnet system returns here.
        If (Settings.SystemType <> Midarel.SystemTypes.BACnet) Then Return

        Dim maxInDoorUnit As Integer = Midarel.SFC.Utility.ConstUtility.GetMaxIndoor(Settings)
        ' With IndoorCountTypes.Type2 the cap is multiplied by GetMaxFamily; for instance, 50 and
        ' 4 give 200. Because this runs after ChangeInputLimitValue, it overrides column 6's cap,
        ' while column 19 keeps the unmultiplied value.
        If Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.Type2 Then
            maxInDoorUnit = maxInDoorUnit * ConstUtility.GetMaxFamily()
        End If
        ' 新しいモデルで許容できる最大数値に変更する
        Dim indoorSheets As New Sheets.IndoorSheets(Me.shtIndoor, Settings, Nothing)
        indoorSheets.SetMaxValue(6, maxInDoorUnit)
    End Sub


    ''' <summary>
    ''' 需要設定シートの組み替え
    ''' </summary>
    Private Sub ChangeDemandSheet()
        ' BeginOperation and EndOperation bracket the whole rebuild of both demand sheets. The
        ' Finally block makes sure EndOperation runs even if a helper call throws.
        Try
            Me.DemandIndoorSheet.BeginOperation()
            Me.DemandOutdoorSheet.BeginOperation()

            Dim demandIndoorSheets As New Sheets.DemandIndoorSheets(Me.DemandIndoorSheet, Settings)
            Dim demandOutdoorSheets As New Sheets.DemandOutdoorSheets(Me.DemandOutdoorSheet, Settings)

            demandIndoorSheets.SetDemandAlarmColumn()
            demandOutdoorSheets.SetDemandAlarmColumn()

            ' Each list defaults to an empty list when its combo box's DataSource is not a List(Of
            ' ResourceItem), so the editors always get a list rather than Nothing.
            Dim zone1List As New List(Of ResourceItem)
            Dim zone2List As New List(Of ResourceItem)
            If TypeOf Me.DemandIndoorComboBox.DataSource Is List(Of ResourceItem) Then
                zone1List = CType(Me.DemandIndoorComboBox.DataSource, List(Of ResourceItem))
            End If
            If TypeOf Me.DemandOutdoorComboBox.DataSource Is List(Of ResourceItem) Then
                zone2List = CType(Me.DemandOutdoorComboBox.DataSource, List(Of ResourceItem))
            End If

            ' The indoor combo box's list goes to the indoor sheet's editors, and the outdoor
            ' combo box's list goes to the outdoor sheet's.
            demandIndoorSheets.SetDemandSheetEditer(zone1List)
            demandOutdoorSheets.SetDemandSheetEditer(zone2List)

            demandIndoorSheets.SetValue()
            demandOutdoorSheets.SetValue()
        Finally
            Me.DemandIndoorSheet.EndOperation()
            Me.DemandOutdoorSheet.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' 制御通信結線の組み替え
    ''' </summary>
    Private Sub ChangeControlCommunicationSheets()
        ' The control-communication sheets are rebuilt only for BACnet.
        If (Settings.SystemType <> Midarel.SystemTypes.BACnet) Then Return

        Dim controlLinkSheets As Sheets.ControlLinkSheets
        Dim controlObjectSheets As Sheets.ControlObjectSheets
        Dim controlPrioritySheets As Sheets.ControlPrioritySheets
        Dim controlPartnerSheets As Sheets.ControlPartnerSheets
        Dim controlForeignDeviceSheets As Sheets.ControlForeignDeviceSheets
        ' 制御結線
        controlLinkSheets = New Sheets.ControlLinkSheets(Me.ControlLinkSheet, Settings)
        controlLinkSheets.SetValue()
        ' Each handler is removed before it is added, so repeated calls leave exactly one
        ' subscription. Without this, every call would attach another copy and a single click
        ' would run the handler several times.
        RemoveHandler Me.ControlLinkSheet.CornerHeaders.HeaderClick, AddressOf Me.ControlLinkSheet_NoHeaderClick
        RemoveHandler Me.ControlLinkSheet.ColumnHeaders.HeaderClick, AddressOf Me.ControlLinkSheet_HeaderClick
        AddHandler Me.ControlLinkSheet.CornerHeaders.HeaderClick, AddressOf Me.ControlLinkSheet_NoHeaderClick
        AddHandler Me.ControlLinkSheet.ColumnHeaders.HeaderClick, AddressOf Me.ControlLinkSheet_HeaderClick
        ' The delete button's state is recomputed only after the sheet has been refilled and its
        ' handlers rewired.
        ChangeControlCommunicationEnabled(Me.ControlLinkDeleteButton, Me.ControlLinkSheet)

        ' The object and priority sheets are only refilled; no header click handlers are attached
        ' to them.
        controlObjectSheets = New Sheets.ControlObjectSheets(Me.ControlObjectSheet, Settings)
        controlObjectSheets.SetValue()

        controlPrioritySheets = New Sheets.ControlPrioritySheets(Me.ControlPrioritySheet, Settings)
        controlPrioritySheets.SetValue()

        ' パートナー機器
        controlPartnerSheets = New Sheets.ControlPartnerSheets(Me.ControlPartnerSheet, Settings)
        controlPartnerSheets.SetValue()
        ' The same remove-then-add pattern keeps a single SelectChanged subscription on the
        ' partner sheet's row headers.
        RemoveHandler Me.ControlPartnerSheet.RowHeaders.HeaderClick, AddressOf Me.ControlPartnerSheet_SelectChanged
        AddHandler Me.ControlPartnerSheet.RowHeaders.HeaderClick, AddressOf Me.ControlPartnerSheet_SelectChanged
        ChangeControlCommunicationEnabled(Me.ControlPartnerDeleteButton, Me.ControlPartnerSheet)

        controlForeignDeviceSheets = New Sheets.ControlForeignDeviceSheets(Me.ControlForeignDeviceSheet, Settings)
        controlForeignDeviceSheets.SetValue()
        ' The foreign device sheet follows the same pattern as the partner sheet: refill, rewire
        ' the row-header click once, then update its delete button.
        RemoveHandler Me.ControlForeignDeviceSheet.RowHeaders.HeaderClick, AddressOf Me.ControlForeignDeviceSheet_SelectChanged
        AddHandler Me.ControlForeignDeviceSheet.RowHeaders.HeaderClick, AddressOf Me.ControlForeignDeviceSheet_SelectChanged
        ChangeControlCommunicationEnabled(Me.ControlForeignDeviceDeleteButton, Me.ControlForeignDeviceSheet)

    End Sub

    ''' <summary>
    ''' 機器/制御設定シートの組み替え(組み替えは実施せず貼付)
    ''' </summary>
    Private Sub ChangeControlIndoorSheets()
        ' Both guards must pass: the system must be BACnet and the change flag must be set.
        If Not (Settings.SystemType = Midarel.SystemTypes.BACnet) Then Return
        If Not _isChangeControlIndoor Then Return       ' BACnet設定 チェンジフラグがfalseの場合は処理を抜ける

        Dim indoorControlSheets As Sheets.ControlIndoorSheets

        '機器設定

        For Each sheet As SettingSheet In Me.ControlIndoorSheets
            ' Each sheet gets its own Try/Finally so its EndOperation always runs. If a rebuild
            ' throws, the flag at the end is never cleared, and the next call rebuilds again.
            Try
                sheet.BeginOperation()
                ' シート関連(行ヘッダー、フォント、値、行の高さなど)
                indoorControlSheets = New Sheets.ControlIndoorSheets(sheet, Settings)
                ' 列定義及びセルの設定
                indoorControlSheets.SetControlColumns()
                ' Editors are applied after the column definitions and before the values, so they
                ' attach to the columns just defined.
                indoorControlSheets.SetAllCellEditer()
                indoorControlSheets.SetValue()
            Finally
                sheet.EndOperation()
            End Try
        Next

        '空調制御
        Dim controlModeSheets As Sheets.ControlModeSheets
        ' The air-conditioning control mode sheet is refilled inside its own
        ' BeginOperation/EndOperation pair, after all the indoor control sheets.
        Try
            Me.ControlModeSheet.BeginOperation()
            controlModeSheets = New Sheets.ControlModeSheets(Me.ControlModeSheet, Settings)
            controlModeSheets.SetValue()
        Finally
            Me.ControlModeSheet.EndOperation()
        End Try

        ' BACnet設定 チェンジフラグをFalseで更新
        _isChangeControlIndoor = False

    End Sub

    ''' <summary>
    ''' インターフェース設定タブの表示・非表示入れ替え
    ''' </summary>
    Private Sub ChangeInterfaceSheetsVisible()
        ' コントロールは１つでも表示されていれば表示
        Dim interfaceSheets As New List(Of SettingSheet)
        ' A sheet is listed if at least one of its rows is not hidden; Exit For stops at the first
        ' visible row. Pulse is checked first, so when both are listed, pulse takes the first
        ' position.
        For addressIndex As Integer = 0 To Me.shtInterfaceSettingPulse.MaxRows - 1 Step 1
            Dim row As GrapeCity.Win.ElTabelleSheet.Row = shtInterfaceSettingPulse.Rows(addressIndex)
            If Not row.Hidden Then
                interfaceSheets.Add(Me.shtInterfaceSettingPulse)
                Exit For
            End If
        Next
        For addressIndex As Integer = 0 To Me.shtInterfaceSettingDio.MaxRows - 1 Step 1
            Dim row As GrapeCity.Win.ElTabelleSheet.Row = shtInterfaceSettingDio.Rows(addressIndex)
            If Not row.Hidden Then
                interfaceSheets.Add(Me.shtInterfaceSettingDio)
                Exit For
            End If
        Next
        'それ以外は表示を切り離す
        FlowLayoutPanel3.Controls.Clear()

        ' Both split containers are hidden before the layout is chosen, so only the one picked
        ' below becomes visible again.
        Me.InterfaceSettingSplitContainer1.Visible = False
        Me.InterfaceSettingSplitContainer2.Visible = False

        ' A count of 0 matches no case, which leaves the flow panel empty and both split
        ' containers hidden.
        Select Case interfaceSheets.Count
            Case 1
                FlowLayoutPanel3.Controls.Add(interfaceSheets(0))
            Case 2
                ' With two sheets, the first goes into Panel1 and the second into Panel2 of the
                ' first split container.
                InterfaceSettingSplitContainer1.Visible = True
                FlowLayoutPanel3.Controls.Add(InterfaceSettingSplitContainer1)
                ' Each panel is cleared before its sheet is added. A WinForms control has only one
                ' parent, so adding it moves it out of any panel that held it before.
                InterfaceSettingSplitContainer1.Panel1.Controls.Clear()
                InterfaceSettingSplitContainer1.Panel1.Controls.Add(interfaceSheets(0))
                InterfaceSettingSplitContainer1.Panel2.Controls.Clear()
                InterfaceSettingSplitContainer1.Panel2.Controls.Add(interfaceSheets(1))
            Case 3
                InterfaceSettingSplitContainer1.Visible = True
                FlowLayoutPanel3.Controls.Add(InterfaceSettingSplitContainer1)
                InterfaceSettingSplitContainer2.Visible = True
                InterfaceSettingSplitContainer1.Panel2.Controls.Clear()
                InterfaceSettingSplitContainer1.Panel2.Controls.Add(InterfaceSettingSplitContainer2)
                InterfaceSettingSplitContainer1.Panel1.Controls.Clear()
                InterfaceSettingSplitContainer1.Panel1.Controls.Add(interfaceSheets(0))
                InterfaceSettingSplitContainer2.Panel1.Controls.Clear()
                InterfaceSettingSplitContainer2.Panel1.Controls.Add(interfaceSheets(1))
                InterfaceSettingSplitContainer2.Panel2.Controls.Clear()
                InterfaceSettingSplitContainer2.Panel2.Controls.Add(interfaceSheets(2))
        End Select
    End Sub

    ''' <summary>
    ''' ゾーン名称シート、コンボボックスの名称変更
    ''' </summary>
    Private Sub ChangeZoneNameTagCaption()
        ' Levels must have at least three entries, because indexes 0–2 are read unconditionally.
        Dim zone1 As String = Settings.LevelSetting.Levels(0).Name
        Dim zone2 As String = Settings.LevelSetting.Levels(1).Name
        Dim zone3 As String = Settings.LevelSetting.Levels(2).Name
        Dim zoneList As New List(Of ResourceItem)
        Dim cmbZoneList As New List(Of ResourceItem)
        If TypeOf Me.cmbZoneName.DataSource Is List(Of ResourceItem) Then
            zoneList = CType(Me.cmbZoneName.DataSource, List(Of ResourceItem))
        End If
        For Each item As ResourceItem In zoneList
            ' Item values 0, 2 and 3 map to levels 0, 1 and 2. Items with any other value keep
            ' their current content but are still copied across.
            Select Case Convert.ToInt32(item.Value)
                Case 0
                    item.Content = zone1
                Case 2
                    item.Content = zone2
                Case 3
                    item.Content = zone3
            End Select
            cmbZoneList.Add(item)
        Next
        ' A new list is assigned rather than the old one, so the DataSource reference changes and
        ' the combo box rebinds to show the renamed items.
        Me.cmbZoneName.DataSource = cmbZoneList

        ' Indoor columns 9–11 get message 289 filled in with each zone name.
        Me.shtIndoor.ColumnHeaders(9).Caption = MessageManager.GetMessage(289, zone1)
        Me.shtIndoor.ColumnHeaders(10).Caption = MessageManager.GetMessage(289, zone2)
        Me.shtIndoor.ColumnHeaders(11).Caption = MessageManager.GetMessage(289, zone3)

        ' The demand indoor sheet shows the raw zone names in header columns 1–3.
        Me.DemandIndoorSheet.ColumnHeaders(1, 0).Caption = zone1
        Me.DemandIndoorSheet.ColumnHeaders(2, 0).Caption = zone2
        Me.DemandIndoorSheet.ColumnHeaders(3, 0).Caption = zone3
    End Sub

    ''' <summary>
    ''' 表示設定モードから詳細設定モードの場合、表示している設定タブを非表示にする
    ''' </summary>
    Private Sub ChangeVisibleDetailSettings()
        ' The tab visibility update runs only when SystemDefault.DetailSettingMode is on.
        If Not SystemDefault.DetailSettingMode Then
            Return
        End If

        ' Layout is suspended on both tab controls while pages are added or removed, and resumed
        ' in Finally even if a visibility change throws.
        Try
            Me.tabSetting.SuspendLayout()
            Me.ControlCommunicationTabControl.SuspendLayout()

            ' Tabs count as visible only in Maintenance mode; that single flag drives all three
            ' visibility methods.
            Dim detailMode As Boolean = Settings.SystemSetting.DetailSettingMode = Midarel.SettingModeType.Maintenance
            ChangeVisibleControlObjectTabPage(detailMode)
            ChangeVisibleOutdoorTabPage(detailMode)
            ChangeVisibleIndoorTabPage(detailMode)
        Finally
            Me.tabSetting.ResumeLayout()
            Me.ControlCommunicationTabControl.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' 制御・インターフェース設定のタブの表示制御
    ''' </summary>
    Private Sub ChangeVisibleControlObjectTabPage(ByVal visible As Boolean) ' 制御対象
        If visible Then
            ' If the object tab is absent, all pages are cleared and only the object and foreign
            ' device tabs are added, in that order. Any other page that was there is dropped.
            If Not Me.ControlCommunicationTabControl.TabPages.Contains(Me.ControlObjectTabPage) Then
                Me.ControlCommunicationTabControl.TabPages.Clear()
                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlObjectTabPage)
                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlForeignDeviceTabPage)
            End If
        Else
            ' Hiding removes only the object tab and leaves the foreign device tab in place.
            Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlObjectTabPage)
        End If
    End Sub
End Class
