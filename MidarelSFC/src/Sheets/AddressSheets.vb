' Drives an address sheet that holds one interface per row, with the interface number in column 0,
' laid out in fixed row sections that depend on the system type. Four public entry points switch
' on Settings.SystemType, and for BACnet also on Settings.ServerType, and pass the work to a
' per-type private routine. ChangeRelayHidden shows only the rows in use, SetValue writes each
' interface's number and object into its row, NumberingAddressData gives unused rows the lowest
' free numbers, and CheckSameAddress reports whether an edited number clashes with another used
' entry of the same group. All of them read the shared Settings object and write to the shared
' sheets object. They agree on row positions only through the same constants and literal offsets,
' so a layout change has to be made in every routine together.
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control

Namespace Sheets

    ''' <summary>
    ''' The row layout used throughout has four parts. WebBased and non-Intelligent BACnet servers
    ''' take 16-row blocks from row 0: rows 0-7 TCS, 8-11 digital IO and 12-15 pulse. The touch
    ''' screen controller takes rows 144-155 TCS, 156-163 IO kit, 164-194 pulse, 195-202 digital IO
    ''' and 203 onward built-in relay. Gateway blocks of 28 rows start at 206, with offsets 0-11
    ''' TCS, 12-15 pulse and 20-23 relay or digital IO. The compliant section uses 430-431 TCS,
    ''' 432-435 pulse and 436-439 digital IO.
    ''' </summary>
    Public Class AddressSheets : Inherits AbstractSheets

        ''' <summary>控制箱</summary>
        Private Const WebBasedDisplayStartRow As Integer = 0
        ''' <summary>制御盤内器具</summary>
        Private Const TouchScreenDisplayStartRow As Integer = 144
        ''' <summary>制御盘外器具（1つ目）</summary>
        Private Const TouchScreenDisplayStartRowLocal As Integer = 206
        ''' <summary>制御盘外器具（32つ目）</summary>
        ''' <remarks>web系設定以外の時</remarks>
        Private Const CompliantDisplayStartRow As Integer = 430
        ''' <summary>BACnet設定制御盤外器具（開始行）</summary>
        ''' <remarks>BACnetLocal</remarks>
        Private Const BACnetLocalDisplayStartRow As Integer = 206
        ''' <summary>MultiRemote設定制御盤外器具（開始行）</summary>
        ''' <remarks>MultiRemote</remarks>
        Private Const MultiRemoteDisplayStartRow As Integer = 206
        ''' <summary>BACnet設定制御盤外器具（内部アドレスオフセット）</summary>
        Private Const BACnetLocalAddressRowOffset As Integer = 20
        ''' <summary>タッチスクリーン一覧間（区切り）</summary>
        Private Const TouchScreenAddressRowSpan As Integer = 28
        ''' <summary>Web(Windows...)一覧間（区切り）</summary>
        Private Const WebBasedAddressRowSpan As Integer = 16
        ''' <summary>BACnet設定一覧間（区切り）</summary>
        Private Const BACnetAddressRowSpan As Integer = 16
        ''' <summary>BACnet local間（区切り）</summary>
        Private Const BACnetLocalAddressRowSpan As Integer = 28
        ''' <summary>BACnet multi間（区切り）</summary>
        Private Const MultiRemoteAddressRowSpan As Integer = 28

#Region " constructor "

        ''' <summary>
        ''' 画面シートを初期化します。
        ''' </summary>
        ''' <param name="sheets">管理するシート</param>
        ''' <param name="settings">設定ｵﾌﾞｼﾞｪｸﾄ</param>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)

        End Sub

#End Region

        ''' <summary>
        ''' シークレットモードの見え方設定をします
        ''' <para>リレー・パルス類・デジタルIO類表示処理
        ''' </para>
        ''' </summary>
        ''' <param name="isSecretMode">シークレットモードフラグ</param>
        Public Sub ChangeRelayHidden(ByVal isSecretMode As Boolean)

            Try
                Me.Sheets.BeginOperation()
                ' HiddenAll runs before the per-type pass. Each per-type routine then sets Hidden
                ' only on the rows of its own sections, so every other row stays as that call left
                ' it.
                HiddenAll()

                '（リレー）
                Select Case Settings.SystemType
                    ' The same type groups are used by ChangeRelayHidden, SetValue and
                    ' NumberingAddressData. A system type missing from every case gets no per-type
                    ' pass, and only the BACnet routine receives isSecretMode.
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen4point0, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        Call ChangeRelayHiddenTouchScreen()
                    Case SystemTypes.CompliantLocal, SystemTypes.CompliantMultiRemote, SystemTypes.CompliantOutdoorRemote,
                        SystemTypes.Compliant485Steel, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Call ChangeRelayHiddenCompliant()
                    Case SystemTypes.WebBased, SystemTypes.Web
                        Call ChangeRelayHiddenWebBased()
                    Case SystemTypes.BACnetLocal, SystemTypes.BACnet
                        Call ChangeRelayHiddenBACnet(isSecretMode)
                    Case SystemTypes.BACnetMultiRemote, SystemTypes.MultiRemote
                        Call ChangeRelayHiddenMultiRemote()

                End Select

            Finally
                ' Reentrant is set to True on every exit, including when a per-type routine
                ' throws, before EndOperation closes the operation opened above.
                Me.Sheets.Reentrant = True
                Me.Sheets.EndOperation()
            End Try

        End Sub


        Public Overrides Sub SetValue()

            Try
                ' ChangeRelayHidden brackets its work with Me.Sheets.BeginOperation, but this
                ' method uses the inherited BeginOperation and never touches Reentrant.
                Me.BeginOperation()

                ' MultiLocal and DualLocal share the TouchScreen routine, and all four
                ' Conventional types share the Compliant one, exactly as in ChangeRelayHidden.
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen4point0, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        Call SetValueTouchScreen()
                    Case SystemTypes.CompliantMultiRemote, SystemTypes.CompliantOutdoorRemote,
                             SystemTypes.CompliantLocal, SystemTypes.Compliant485Steel,
                             SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Call SetValueCompliant()
                    Case SystemTypes.WebBased, SystemTypes.Web
                        Call SetValueWebBased()
                    Case SystemTypes.BACnetLocal, SystemTypes.BACnet
                        Call SetValueBACnet()
                    Case SystemTypes.BACnetMultiRemote, SystemTypes.MultiRemote
                        Call SetValueMultiRemote()

                End Select

            Finally
                Me.EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける
        ''' </summary>
        Public Sub NumberingAddressData()
            Try
                Me.BeginOperation()

                ' Each per-type numbering routine writes generated numbers only into column 0 of
                ' the sheet; none of them updates the InterfaceNo values held in the settings
                ' objects.
                Select Case Settings.SystemType
                    Case SystemTypes.TouchScreen, SystemTypes.TouchScreen4point0, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        Call NumberingAddressDataTouchScreen()
                    Case SystemTypes.CompliantMultiRemote, SystemTypes.CompliantOutdoorRemote,
                             SystemTypes.CompliantLocal, SystemTypes.Compliant485Steel, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Call NumberingAddressDataCompliant()
                    Case SystemTypes.WebBased, SystemTypes.Web
                        Call NumberingAddressDataWebBased()
                    Case SystemTypes.BACnetLocal, SystemTypes.BACnet
                        Call NumberingAddressDataBACnet()
                    Case SystemTypes.BACnetMultiRemote, SystemTypes.MultiRemote
                        Call NumberingAddressDataMultiRemote()

                End Select

            Finally
                Me.EndOperation()
            End Try
        End Sub

#Region " WEBBASEDタイプ "

        ''' <summary>
        ''' WebBaseの見え方設定をします
        ''' <para>リレー表示処理</para>
        ''' </summary>
        Private Sub ChangeRelayHiddenWebBased()
            Dim serverIndex As Integer

            ' Every entry of ServerSettings is visited, so each server owns the 16-row block that
            ' starts at serverIndex * 16, whether or not its rows end up shown.
            For serverIndex = 0 To Settings.ServerSettings.Count - 1
                Dim canUsed As Boolean = True

                ' Rows are shown only when canUsed is False. That happens for server 0 when
                ' IntegrationServer is Disable, and for servers 1 to GatewayCount when it is Valid;
                ' every other server keeps all 16 of its rows hidden.
                If serverIndex = 0 AndAlso Settings.SystemSetting.IntegrationServer = Permissions.Disable Then
                    canUsed = False
                ElseIf serverIndex <> 0 AndAlso serverIndex < Settings.SystemSetting.GatewayCount + 1 _
                        AndAlso Settings.SystemSetting.IntegrationServer = Permissions.Valid Then

                    canUsed = False
                End If

                '制御BOX中の見え方
                Dim serverSetting As ServerSetting = Settings.ServerSettings(serverIndex)

                'TCSｱﾄﾞﾚｽ
                For i = 0 To WebBasedAddressRowSpan / 2 - 1
                    ' WebBasedAddressRowSpan / 2 - 1 is 7, so the TCS part of the block is its
                    ' first 8 rows.
                    Dim relayHidden As Boolean = True

                    ' Rows at or past TcsNetCount stay hidden. For example, with canUsed False and
                    ' TcsNetCount 3, server 2 shows rows 32, 33 and 34 and hides rows 35 to 39.
                    If canUsed = False AndAlso i < serverSetting.TcsNetCount Then
                        relayHidden = False
                    End If


                    Dim row As Integer
                    row = WebBasedDisplayStartRow + serverIndex _
                                                    * WebBasedAddressRowSpan + i
                    sheets.Rows(row).Hidden = relayHidden

                Next i

                'デジタルIO
                For i = 0 To WebBasedAddressRowSpan / 4 - 1
                    Dim relayHidden As Boolean = True

                    If canUsed = False AndAlso i < serverSetting.DigitalIOCount Then
                        relayHidden = False
                    End If

                    Dim row As Integer
                    ' WebBasedDisplayStartRow is 0, so leaving it out gives the same result as the
                    ' TCS formula. Digital IO takes block offsets 8 to 11, for example rows 24 to
                    ' 27 for server 1.
                    row = serverIndex * WebBasedAddressRowSpan + i + 8
                    sheets.Rows(row).Hidden = relayHidden

                Next i

                'Pulse
                For i = 0 To WebBasedAddressRowSpan / 4 - 1
                    Dim relayHidden As Boolean = True

                    If canUsed = False AndAlso i < serverSetting.PulseCount Then
                        relayHidden = False
                    End If

                    Dim row As Integer
                    ' Pulse takes the last 4 rows of the block, offsets 12 to 15; for server 0
                    ' these are rows 12 to 15.
                    row = serverIndex * WebBasedAddressRowSpan + i + 12
                    sheets.Rows(row).Hidden = relayHidden

                Next i

            Next serverIndex

        End Sub

        ''' <summary>
        ''' WebBaseの値を初期する
        ''' <para>リレー表示処理</para>
        ''' </summary>
        Private Sub SetValueWebBased()
            ' Every server is written, used or not. Each SetValueRepeatedly call writes one row
            ' per array element, so TcsNetInterface must hold at most 8 entries and the other two
            ' arrays at most 4 each. Longer arrays run into the next section or block.
            For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                '制御BOX中の見え方
                Dim serverSetting As ServerSetting = Settings.ServerSettings(serverIndex)

                Call SetValueRepeatedly(WebBasedDisplayStartRow _
                        + (serverIndex * WebBasedAddressRowSpan), serverSetting.TcsNetInterface)

                Call SetValueRepeatedly(WebBasedDisplayStartRow _
                        + (serverIndex * WebBasedAddressRowSpan + 8), serverSetting.DigitalIOInterface)

                Call SetValueRepeatedly(WebBasedDisplayStartRow _
                        + (serverIndex * WebBasedAddressRowSpan + 12), serverSetting.PulseInterface)

            Next serverIndex

        End Sub

#End Region

#Region " BACNET/MULTIタイプ "

        ''' <summary>
        ''' TouchScreenの見え方設定をします
        ''' <para>リレー表示処理</para>
        ''' </summary>
        Private Sub ChangeRelayHiddenTouchScreen()
            ' ControllerSetting supplies the pulse count for rows 164-194 and, for the non-gateway
            ' types, the TCS and digital IO counts. IO kit rows 156-163 show the first IOKitCount
            ' entries.
            Dim controllerSetting As ServerSetting = Settings.ControllerSetting

            'IOKit
            ChangeRelayHiddenRepeatedly(0, 7, 156, Settings.SystemSetting.IOKitCount)

            'Pulse(制御盤内器具)
            ChangeRelayHiddenRepeatedly(0, 30, 164, controllerSetting.PulseCount)

            ' Only plain TouchScreen shows gateway blocks. TouchScreen4point0, MultiLocal and
            ' DualLocal instead show controller TCS rows 144-155 and digital IO rows 195-202.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen

                    '-マルチリモコン設定　開始
                    '子機（リレーデータ）
                    For gatewayIndex As Integer = 0 To Settings.SystemSetting.GatewayCount - 1

                        ' The TCS call covers 31 rows (indexes 0 to 30), which reaches past the
                        ' 28-row block. The relay and pulse calls that follow, and the next
                        ' gateway's TCS call, therefore overwrite the overlapping rows, so this
                        ' order has to be kept. In China those two calls are skipped and the rows
                        ' keep what the TCS call set. Only the first GatewayCount entries are
                        ' visited here.
                        Dim serverSetting As ServerSetting = Settings.IntelligentServerSettings(gatewayIndex)

                        '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                        '表示
                        '制御盤外器具
                        ChangeRelayHiddenRepeatedly(0, 30, TouchScreenDisplayStartRowLocal + gatewayIndex * TouchScreenAddressRowSpan, serverSetting.TcsNetCount)


                        'タブレットの場合
                        If Not Settings.CountryType = CountryTypes.China Then

                            '■リレー
                            '表示
                            ChangeRelayHiddenRepeatedly(0, 3, TouchScreenDisplayStartRowLocal + gatewayIndex * TouchScreenAddressRowSpan + BACnetLocalAddressRowOffset, serverSetting.DigitalIOCount)


                            '■PULSE
                            '表示
                            ChangeRelayHiddenRepeatedly(0, 3, TouchScreenDisplayStartRowLocal + gatewayIndex * TouchScreenAddressRowSpan + 12, serverSetting.PulseCount)

                        End If
                    Next gatewayIndex
                    '-マルチリモコン設定　終端

                Case SystemTypes.TouchScreen4point0, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: TouchScreen4point0's branch (the controller's nets, which their file manager writes)

                    '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                    '表示
                    ChangeRelayHiddenRepeatedly(0, 11, TouchScreenDisplayStartRow, controllerSetting.TcsNetCount)

                    '■デジタルIO
                    '表示
                    ChangeRelayHiddenRepeatedly(0, 7, 195, controllerSetting.DigitalIOCount)

            End Select
        End Sub

        ''' <summary>
        ''' CompliantTypeの見え方設定をします
        ''' <para>リレー・パルス類・デジタルIO類表示処理</para>
        ''' </summary>
        Private Sub ChangeRelayHiddenCompliant()
            ' Rows 430 and 431 are always hidden, because a condition of 0 hides every index. The
            ' pulse rows 432-435 and digital IO rows 436-439 show the first PulseCount and
            ' DigitalIOCount entries of CompliantSetting.
            Dim controllerSetting As ServerSetting = Settings.CompliantSetting

            '■TCSﾊﾞｯｸｱｯﾌﾟデータ
            '非表示
            ChangeRelayHiddenRepeatedly(0, 1, 430, 0)


            '■PULSE
            '表示
            ChangeRelayHiddenRepeatedly(0, 3, CompliantDisplayStartRow + 2, controllerSetting.PulseCount)

            '■デジタルIO
            '表示
            ChangeRelayHiddenRepeatedly(0, 3, CompliantDisplayStartRow + 6, controllerSetting.DigitalIOCount)

        End Sub

        ''' <summary>
        ''' BACnetローカルの見え方設定をします
        ''' <para>リレー・パルス類・デジタルIO類表示処理</para>
        ''' </summary>
        Private Sub ChangeRelayHiddenBACnet(ByVal isSecretMode As Boolean)

            ' The Intelligent server type uses a single gateway, ServerSettings(1), laid out like
            ' a gateway block: TCS at 206-217 and digital IO at 226-229. Every other server type
            ' uses the 16-row server blocks from row 0, so ServerSettings needs at least two
            ' entries for the Intelligent case.
            Select Case Settings.ServerType
                Case ServerTypes.Intelligent
                    '-機能別設定----------------------------------
                    Dim serverSetting As ServerSetting = Settings.ServerSettings(1)

                    '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                    '表示
                    ChangeRelayHiddenRepeatedly(0, 11, 206, serverSetting.TcsNetCount)


                    '■デジタルIO
                    '表示
                    ChangeRelayHiddenRepeatedly(0, 3, 226, serverSetting.DigitalIOCount)

                Case Else


                    'サーバー
                    For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                        ' canUsed stays True for server 0 and for servers above GatewayCount, and
                        ' True hides every row of the block. Only servers 1 to GatewayCount can
                        ' show rows; for example, GatewayCount 2 allows servers 1 and 2.
                        ' IntegrationServer is not consulted here, unlike in the WebBased routine.
                        Dim canUsed As Boolean = True

                        If serverIndex = 0 Then
                            canUsed = True
                        ElseIf serverIndex <> 0 AndAlso serverIndex < Settings.SystemSetting.GatewayCount + 1 Then
                            canUsed = False
                        End If

                        '制御BOX中の見え方
                        Dim serverSetting As ServerSetting = Settings.ServerSettings(serverIndex)

                        'TCSｱﾄﾞﾚｽ
                        For i = 0 To BACnetAddressRowSpan / 2 - 1
                            Dim relayHidden As Boolean = True

                            ' A TCS row shows only for a usable server with i below TcsNetCount.
                            ' For example, server 1 with TcsNetCount 5 shows rows 16 to 20.
                            If canUsed = False AndAlso i < serverSetting.TcsNetCount Then
                                relayHidden = False
                            End If

                            'ServerTypeがBACnetMultiRomoの場合は非表示
                            If Settings.ServerType = ServerTypes.BACnetMultiRemoto Then
                                ' The BACnetMultiRemoto server type overrides both conditions, so
                                ' every one of its TCS rows is hidden.
                                relayHidden = True
                            End If

                            Dim row As Integer
                            row = serverIndex * BACnetAddressRowSpan + i

                            sheets.Rows(row).Hidden = relayHidden

                        Next i

                        'デジタルIO
                        For i = 0 To BACnetAddressRowSpan / 4 - 1

                            Dim relayHidden As Boolean = True

                            If canUsed = False AndAlso i < serverSetting.DigitalIOCount Then
                                relayHidden = False
                            End If

                            '秘密モードでなく、かつデジタルバイナリ設定なしの場合、デジアルIOは非表示とする
                            If Settings.ServerType = ServerTypes.BACnetProtocolConvertor137 Or
                                Settings.ServerType = ServerTypes.BACnetProtocolConvertor152 Or
                                Settings.ServerType = ServerTypes.BACnetMultiRemoto Then
                                ' For the two protocol convertor types and BACnetMultiRemoto,
                                ' Or-ing with Not isSecretMode means a digital IO row shows only
                                ' in secret mode, and only when it would otherwise be shown. For
                                ' other server types the mode has no effect.
                                relayHidden = relayHidden Or Not isSecretMode
                            End If

                            Dim row As Integer
                            ' Digital IO rows sit at offsets 8 to 11 of the block, for example
                            ' rows 40 to 43 for server 2.
                            row = serverIndex * BACnetAddressRowSpan + i + 8

                            sheets.Rows(row).Hidden = relayHidden

                        Next i

                        'Pulse
                        For i = 0 To BACnetAddressRowSpan / 4 - 1
                            ' Pulse rows at offsets 12 to 15 are hidden for every server whatever
                            ' PulseCount holds, and SetValueBACnet writes no pulse values to them.
                            Dim relayHidden As Boolean = True

                            'pulseは非表示
                            relayHidden = True

                            Dim row As Integer
                            row = serverIndex * BACnetAddressRowSpan + i + 12
                            sheets.Rows(row).Hidden = relayHidden
                        Next i
                    Next serverIndex
            End Select


        End Sub

        ''' <summary>
        ''' BACnetリモートの見え方設定をします
        ''' <para>リレー・パルス類・デジタルIO類表示処理</para>
        ''' </summary>
        Private Sub ChangeRelayHiddenMultiRemote()

            ' MultiRemote reads only ServerSettings(1), so at least two server settings must
            ' exist. Only TCS rows 206-217 are set here; no digital IO or pulse rows are touched.
            Dim gateway1 As ServerSetting = Settings.ServerSettings(1)

            '■TCSﾊﾞｯｸｱｯﾌﾟデータ
            '表示
            ChangeRelayHiddenRepeatedly(0, 11, 206, gateway1.TcsNetCount)


        End Sub


        ''' <summary>
        ''' 行を表示/非表示する(Repeatedly)
        ''' </summary>
        ''' <param name="startIndex">開始インデックス</param>
        ''' <param name="EndIndex">終了インデックス</param>
        ''' <param name="startRow">開始行</param>
        ''' <param name="condition">表示非表示対象</param>
        Private Sub ChangeRelayHiddenRepeatedly(ByVal startIndex As Integer,
                                                ByVal EndIndex As Integer,
                                                ByVal startRow As Integer,
                                                ByVal condition As Integer)
            ' Both ends of the range are inclusive, and the row changed is startRow + i, so
            ' startIndex shifts the rows as well as choosing which indexes are compared.
            For i As Integer = startIndex To EndIndex

                Dim relayHidden As Boolean = True
                ' condition is the number of leading indexes to show. For example, (0, 7, 156, 3)
                ' shows rows 156 to 158 and hides 159 to 163. A condition of 0 or less hides the
                ' whole range, and one above EndIndex shows all of it.
                If i < condition Then
                    relayHidden = False
                End If

                Dim row As Integer
                row = startRow + i

                sheets.Rows(row).Hidden = relayHidden

            Next i

        End Sub

        ''' <summary>
        ''' Touchscreenの値を初期する
        ''' <para>リレー表示処理</para>
        ''' </summary>
        Private Sub SetValueTouchScreen()
            Dim row As Integer
            Dim controllerSetting As ServerSetting = Settings.ControllerSetting

            'IOKit
            row = 156
            ' Every IOKitSettings entry is written, not just the first IOKitCount, from row 156
            ' downward, so more than 8 entries would reach the pulse rows at 164. The row Tag
            ' keeps the IOKitInterface object beside its number.
            For i = 0 To Settings.IOKitSettings.Count - 1
                Dim iokitInterface As IOKitInterface = Settings.IOKitSettings(i)
                sheets.Rows(row).Tag = iokitInterface
                sheets.SetValue(0, row, iokitInterface.InterfaceNo)
                row += 1
            Next i

            'Pulse ControllerSetting・・・タブレット
            If Settings.CountryType = CountryTypes.China Then

                ' In China pulse numbers come from ControllerBuildInSetting, elsewhere from
                ' ControllerSetting. NumberingAddressDataTouchScreen and
                ' CheckSameAddressTouchScreen make the same choice.
                Call SetValueRepeatedly(164, Settings.ControllerBuildInSetting.PulseInterface)

            Else

                Call SetValueRepeatedly(164, Settings.ControllerSetting.PulseInterface)

            End If

            ' Plain TouchScreen writes every IntelligentServerSettings entry at 206 + 28 * index:
            ' TCS at offset 0, and outside China digital IO at 20 and pulse at 12. The other three
            ' types write controller TCS at 144, digital IO at 195 and the built-in relay
            ' interfaces at 203.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen

                    '-マルチリモコン設定　開始
                    For gatewayIndex As Integer = 0 To Settings.IntelligentServerSettings.Length - 1

                        Dim serverSetting As ServerSetting = Settings.IntelligentServerSettings(gatewayIndex)

                        '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                        Call SetValueRepeatedly(TouchScreenDisplayStartRowLocal + (gatewayIndex * TouchScreenAddressRowSpan), serverSetting.TcsNetInterface)

                        'タブレットの場合
                        If Not Settings.CountryType = CountryTypes.China Then

                            '■リレー
                            Call SetValueRepeatedly(TouchScreenDisplayStartRowLocal + (gatewayIndex * TouchScreenAddressRowSpan + BACnetLocalAddressRowOffset), serverSetting.DigitalIOInterface)

                            '■PULSE
                            Call SetValueRepeatedly(TouchScreenDisplayStartRowLocal + (gatewayIndex * TouchScreenAddressRowSpan + 12), serverSetting.PulseInterface)
                        End If
                    Next gatewayIndex
                    '-マルチリモコン設定　終端

                Case SystemTypes.TouchScreen4point0, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: TouchScreen4point0's branch (the controller's nets, which their file manager writes)

                    '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                    Call SetValueRepeatedly(TouchScreenDisplayStartRow, controllerSetting.TcsNetInterface)

                    '■デジタルIO
                    Call SetValueRepeatedly(195, controllerSetting.DigitalIOInterface)

                    '■リレー機内蔵
                    Call SetValueRepeatedly(203, Settings.ControllerBuildInSetting.IOInterface)

            End Select

        End Sub

        ''' <summary>
        ''' Compliantの値を初期する
        ''' <para>リレー表示処理</para>
        ''' </summary>
        Private Sub SetValueCompliant()

            ' The first two TCS entries of CompliantSetting are overwritten in the settings object
            ' itself with numbers 1 and 2. TcsNetInterface therefore needs at least two elements.
            Dim controllerSetting As ServerSetting = Settings.CompliantSetting

            '■TCSﾊﾞｯｸｱｯﾌﾟデータ
            controllerSetting.TcsNetInterface(0).InterfaceNo = 1
            controllerSetting.TcsNetInterface(1).InterfaceNo = 2
            ' The pulse values written next start at 432, so only the first two TCS elements keep
            ' their rows, 430 and 431. Digital IO follows from 436.
            Call SetValueRepeatedly(430, controllerSetting.TcsNetInterface)

            '■PULSE
            Call SetValueRepeatedly(432, controllerSetting.PulseInterface)

            '■デジタルIO
            Call SetValueRepeatedly(436, controllerSetting.DigitalIOInterface)

        End Sub

        ''' <summary>
        ''' BACnetの値を初期する
        ''' <para>リレー表示処理</para>
        ''' </summary>
        Private Sub SetValueBACnet()
            Select Case Settings.ServerType
                Case ServerTypes.Intelligent
                    ' For the Intelligent type, each row's upper limit is set to the array length
                    ' before the numbers are written. For example, a 12-entry TcsNetInterface
                    ' gives rows 206 to 217 a maximum of 12.
                    Dim serverSetting As ServerSetting = Settings.ServerSettings(1)

                    '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                    Call SetMaxValueRepeatedly(206, serverSetting.TcsNetInterface)

                    '■デジタルIO
                    Call SetMaxValueRepeatedly(226, serverSetting.DigitalIOInterface)



                    '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                    Call SetValueRepeatedly(206, serverSetting.TcsNetInterface)

                    '■デジタルIO
                    Call SetValueRepeatedly(226, serverSetting.DigitalIOInterface)

                Case Else


                    For serverIndex As Integer = 0 To Settings.ServerSettings.Count - 1
                        '制御BOX中の見え方
                        Dim serverSetting As ServerSetting = Settings.ServerSettings(serverIndex)

                        Dim startRow As Integer
                        ' Other server types place every ServerSettings entry at serverIndex * 16
                        ' and write only TCS and digital IO. The numbering routine uses
                        ' serverSetting.No * 16 instead, so both routines target the same rows
                        ' only while No equals the index.
                        startRow = serverIndex * BACnetAddressRowSpan

                        Call SetValueRepeatedly(startRow, serverSetting.TcsNetInterface)

                        Call SetValueRepeatedly(startRow + 8, serverSetting.DigitalIOInterface)

                    Next serverIndex
            End Select

        End Sub

        ''' <summary>
        ''' MultiRemoteの値を初期する
        ''' </summary>
        Private Sub SetValueMultiRemote()
            ' Follows the same pattern as the Intelligent BACnet case: ServerSettings(1) first
            ' gets its limits and then its values, in rows 206 onward.
            Dim serverSetting As ServerSetting = Settings.ServerSettings(1)

            '■TCSﾊﾞｯｸｱｯﾌﾟデータ
            Call SetMaxValueRepeatedly(206, serverSetting.TcsNetInterface)

            '■TCSﾊﾞｯｸｱｯﾌﾟデータ
            Call SetValueRepeatedly(206, serverSetting.TcsNetInterface)

        End Sub

        ''' <summary>
        ''' 行に値を設定します（繰り返し）
        ''' </summary>
        ''' <param name="startRow">開始行</param>
        ''' <param name="condition">各行に設定する値</param>
        Private Sub SetValueRepeatedly(ByVal startRow As Integer, ByVal condition() As RelayInterface)

            Dim row As Integer = startRow

            ' One row per element, starting at startRow. Column 0 gets InterfaceNo and the row Tag
            ' keeps the RelayInterface itself; an empty array writes nothing.
            For Each cnd In condition
                sheets.Rows(row).Tag = cnd
                sheets.SetValue(0, row, cnd.InterfaceNo)
                row += 1
            Next

        End Sub

        ''' <summary>
        ''' 行に上限を設定します（繰り返し）
        ''' </summary>
        ''' <param name="startRow">開始行</param>
        ''' <param name="condition">各行に設定する値</param>
        Private Sub SetMaxValueRepeatedly(ByVal startRow As Integer, ByVal condition() As RelayInterface)

            Dim row As Integer = startRow

            For Each cnd In condition
                ' Every row gets the same limit, the element count converted to Decimal, and the
                ' elements themselves are never read. For example, 4 entries set a maximum of 4 on
                ' rows startRow to startRow + 3.
                Me.SetMaxValue(0, row, CDec(condition.Length))
                row += 1
            Next

        End Sub

        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける(WebBase)
        ''' </summary>
        Private Sub NumberingAddressDataWebBased()

            ' Servers 0 to GatewayCount are walked inclusive, so ServerSettings needs at least
            ' GatewayCount + 1 entries. The block start comes from serverSetting.No rather than
            ' the loop index; for example, No 2 numbers rows from 32, 40 and 44.
            For serverIndex As Integer = 0 To Settings.SystemSetting.GatewayCount
                Dim serverSetting As ServerSetting = Settings.ServerSettings(serverIndex)

                Call NumberingAddressDataRepeatedly(serverSetting.TcsNetCount,
                                                    serverSetting.TcsNetInterface, serverSetting.No * 16)

                Call NumberingAddressDataRepeatedly(serverSetting.DigitalIOCount,
                                                    serverSetting.DigitalIOInterface, serverSetting.No * 16 + 8)

                Call NumberingAddressDataRepeatedly(serverSetting.PulseCount,
                                                    serverSetting.PulseInterface, serverSetting.No * 16 + 12)
            Next serverIndex

        End Sub


        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける（TouchScreen)
        ''' </summary>
        Private Sub NumberingAddressDataTouchScreen()

            Dim controllerSetting As ServerSetting = Settings.ControllerSetting

            'TCSﾊﾞｯｸｱｯﾌﾟﾃﾞｰﾀ
            '制御BOX中の見え方
            If Settings.SystemType = SystemTypes.TouchScreen4point0 OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then ' MultiLocal, DualLocal: TouchScreen4point0's branch (the controller's nets, which their file manager writes)
                ' Only these three types have controller TCS rows 144-155 to number. Plain
                ' TouchScreen numbers its gateway TCS rows in the loop further down.
                Call NumberingAddressDataRepeatedly(controllerSetting.TcsNetCount,
                                                    controllerSetting.TcsNetInterface, 144)
            End If

            'リレー
            Dim usedInterface As New List(Of Integer)
            ' IO kit numbering repeats the algorithm of NumberingAddressDataRepeatedly inline
            ' because it reads IOKitSettings and IOKitCount rather than a ServerSetting. The first
            ' IOKitCount numbers are reserved, and each later row from 156 + IOKitCount gets the
            ' lowest free number.
            For i = 0 To Settings.SystemSetting.IOKitCount - 1
                If Not usedInterface.Contains(Settings.IOKitSettings(i).InterfaceNo) Then
                    usedInterface.Add(Settings.IOKitSettings(i).InterfaceNo)
                End If

            Next i

            Dim newInterface As Integer
            For rowIndex = (Settings.SystemSetting.IOKitCount) To Settings.IOKitSettings.Count - 1

                ' The search runs upward from 1 for the lowest number not yet taken. Each pick is
                ' added to the list, so consecutive rows get distinct numbers.
                For num = 1 To Integer.MaxValue
                    If Not usedInterface.Contains(num) Then
                        newInterface = num
                        Exit For
                    End If
                Next num

                ' Example: IOKitCount 2 with numbers 1 and 3, and 4 entries in total. Row 158 gets
                ' 2 and row 159 gets 4.
                sheets.SetValue(0, 156 + rowIndex, newInterface)
                usedInterface.Add(newInterface)
            Next rowIndex


            'デジタルIO
            If Settings.SystemType = SystemTypes.TouchScreen4point0 Then
                ' Digital IO rows from 195 are numbered only for TouchScreen4point0; MultiLocal
                ' and DualLocal skip this step.
                Call NumberingAddressDataRepeatedly(controllerSetting.DigitalIOCount,
                                                    controllerSetting.DigitalIOInterface, 195)
            End If

            'pulse
            If Settings.CountryType = CountryTypes.China Then

                ' In China the count still comes from ControllerSetting.PulseCount, while the kept
                ' numbers come from the built-in pulse array.
                Call NumberingAddressDataRepeatedly(controllerSetting.PulseCount,
                                                    Settings.ControllerBuildInSetting.PulseInterface, 164)

            Else

                Call NumberingAddressDataRepeatedly(controllerSetting.PulseCount,
                                                    controllerSetting.PulseInterface, 164)
            End If

            If Settings.SystemType = SystemTypes.TouchScreen Then


                ' controllerSetting is reused for each gateway here, so every controller step
                ' above must stay before this loop. Every IntelligentServerSettings entry is
                ' numbered, in blocks at 206 + 28 * index.
                For gatewayIndex As Integer = 0 To Settings.IntelligentServerSettings.Length - 1

                    controllerSetting = Settings.IntelligentServerSettings(gatewayIndex)

                    'Remote
                    'TCSﾊﾞｯｸｱｯﾌﾟﾃﾞｰﾀ
                    Call NumberingAddressDataRepeatedly(controllerSetting.TcsNetCount,
                                controllerSetting.TcsNetInterface, 206 + gatewayIndex * 28)

                    ' Outside China the relay rows (offset 20) and pulse rows (offset 12) of each
                    ' block are numbered as well, the same rows SetValueTouchScreen writes.
                    If Not Settings.CountryType = CountryTypes.China Then

                        'リレー
                        Call NumberingAddressDataRepeatedly(controllerSetting.DigitalIOCount,
                                                            controllerSetting.DigitalIOInterface, 206 + gatewayIndex * 28 + 20)

                        'pulse
                        Call NumberingAddressDataRepeatedly(controllerSetting.PulseCount,
                                                            controllerSetting.PulseInterface, 206 + gatewayIndex * 28 + 12)
                    End If
                Next gatewayIndex
            End If
        End Sub


        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける（Compliant)
        ''' </summary>
        Private Sub NumberingAddressDataCompliant()
            ' The TCS call uses a count of 0, which reserves nothing. With at least two TCS
            ' entries, rows 430 and 431 therefore always get 1 and 2, the numbers
            ' SetValueCompliant stores. Pulse and digital IO keep their first PulseCount and
            ' DigitalIOCount numbers and fill the remaining rows from 432 and 436.
            Dim compliantSetting As ServerSetting = Settings.CompliantSetting

            'TCSﾊﾞｯｸｱｯﾌﾟﾃﾞｰﾀ
            '制御BOX中の見え方
            ' Only the first two entries have rows (430 and 431); the pulse rows follow them.
            Call NumberingAddressDataRepeatedly(0, compliantSetting.TcsNetInterface.Take(2).ToArray(), 430)

            'pulse
            Call NumberingAddressDataRepeatedly(compliantSetting.PulseCount,
                                                compliantSetting.PulseInterface, 432)

            'デジタル
            Call NumberingAddressDataRepeatedly(compliantSetting.DigitalIOCount,
                                                compliantSetting.DigitalIOInterface, 436)

        End Sub

        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける（BACnet)
        ''' </summary>
        Private Sub NumberingAddressDataBACnet()

            Dim serverSetting As ServerSetting

            If Settings.ServerType = ServerTypes.Intelligent Then

                ' The Intelligent type numbers only ServerSettings(1), at the gateway-style rows
                ' 206 and 226. BACnet pulse rows are never numbered.
                serverSetting = Settings.ServerSettings(1)

                '■TCSﾊﾞｯｸｱｯﾌﾟデータ
                Call NumberingAddressDataRepeatedly(serverSetting.TcsNetCount, serverSetting.TcsNetInterface, 206)

                '■デジタルIO
                Call NumberingAddressDataRepeatedly(serverSetting.DigitalIOCount, serverSetting.DigitalIOInterface, 226)

            Else
                For serverIndex As Integer = 0 To Settings.SystemSetting.GatewayCount
                    serverSetting = Settings.ServerSettings(serverIndex)

                    Dim startRow As Integer
                    ' Other server types place each server at No * 16, with digital IO 8 rows
                    ' later; for example, No 1 gives rows from 16 and 24.
                    startRow = serverSetting.No * 16

                    Call NumberingAddressDataRepeatedly(serverSetting.TcsNetCount, serverSetting.TcsNetInterface, startRow)

                    'デジタルIO
                    Call NumberingAddressDataRepeatedly(serverSetting.DigitalIOCount, serverSetting.DigitalIOInterface, startRow + 8)
                Next serverIndex
            End If
        End Sub

        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける(MultiRemote)
        ''' </summary>
        Private Sub NumberingAddressDataMultiRemote()

            ' Only TCS rows from 206 for ServerSettings(1) are numbered, the same rows the other
            ' two MultiRemote routines touch.
            Dim gateway1 As ServerSetting = Settings.ServerSettings(1)

            'TCSﾊﾞｯｸｱｯﾌﾟﾃﾞｰﾀ
            Call NumberingAddressDataRepeatedly(gateway1.TcsNetCount,
                                                    gateway1.TcsNetInterface, 206)

        End Sub


        ''' <summary>
        ''' PCM及びリレー、パルス類、デジタルIOの番号を振り分ける
        ''' </summary>
        ''' <param name="count">アドレス数</param>
        ''' <param name="relay">リレー情報</param>
        ''' <param name="row">シート行</param>
        Private Sub NumberingAddressDataRepeatedly(ByVal count As Integer,
                                                   ByVal relay() As RelayInterface,
                                                   ByVal row As Integer)
            Dim usedInterface As New List(Of Integer)
            ' The first count entries are kept, and each distinct number among them is recorded
            ' once. count must not exceed relay.Length, because relay(i) is read for every i below
            ' it. Numbers of 0 or less never block anything, because the search starts at 1.
            For i = 0 To count - 1
                If Not usedInterface.Contains(relay(i).InterfaceNo) Then
                    usedInterface.Add(relay(i).InterfaceNo)
                End If

            Next i

            Dim newInterface As Integer
            ' Entries from index count to the end are treated as unused. Example: count 2, kept
            ' numbers 3 and 1, length 4, so index 2 gets 2 and index 3 gets 4, at row + 2 and row
            ' + 3. Count 0 numbers the whole array 1 to n.
            For rowIndex = (count) To relay.Length - 1

                For num = 1 To Integer.MaxValue
                    If Not usedInterface.Contains(num) Then
                        newInterface = num
                        Exit For
                    End If
                Next num

                ' Only the sheet cell receives the new number; relay(rowIndex).InterfaceNo itself
                ' is left unchanged here.
                sheets.SetValue(0, row + rowIndex, newInterface)
                usedInterface.Add(newInterface)
            Next rowIndex
        End Sub

        ''' <summary>
        ''' アドレス重複のチェックする
        ''' </summary>
        ''' <param name="changeRow">変更行</param>
        ''' <param name="address">変更後値</param>
        ''' <returns>True:重複　False:重複なし</returns>
        Public Function CheckSameAddress(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
            Dim isSame As Boolean = False

            ' True means another used entry of the same group already has this number. Types
            ' missing from these cases, such as MultiLocal, DualLocal, Web and the Conventional
            ' types, always get False.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen4point0
                    isSame = CheckSameAddressTouchScreen(changeRow, address)
                Case SystemTypes.CompliantMultiRemote, SystemTypes.CompliantOutdoorRemote,
                                            SystemTypes.CompliantLocal, SystemTypes.Compliant485Steel
                    isSame = CheckSameAddressCompliant(changeRow, address)
                Case SystemTypes.WebBased
                    isSame = CheckSameAddressWebBased(changeRow, address)
                Case SystemTypes.BACnetLocal, SystemTypes.BACnet
                    isSame = CheckSameAddressBACnet(changeRow, address)
                Case SystemTypes.BACnetMultiRemote, SystemTypes.MultiRemote
                    isSame = CheckSameAddressMultiRemote(changeRow, address)

            End Select

            Return isSame

        End Function

        ''' <summary>
        ''' アドレス重複のチェックする(タッチスクリーン）
        ''' </summary>
        ''' <param name="changeRow">変更行</param>
        ''' <param name="address">変更後値</param>
        ''' <returns>True:重複　False:重複なし</returns>
        Private Function CheckSameAddressTouchScreen(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
            Dim isSame As Boolean = False
            ' Rows 144-205 belong to the controller. Every other row is read as part of a 28-row
            ' gateway block counted from 206.
            If changeRow >= 144 AndAlso changeRow < 206 Then
                '制御BOX中の見え方
                Dim controllerSetting As ServerSetting = Settings.ControllerSetting
                Dim changeOffset As Integer = changeRow - 144

                ' changeOffset maps back to the layout: 0-11 TCS, 12-19 IO kit, 20-50 pulse, 51-58
                ' digital IO and 59 onward built-in relay. Each branch compares only against the
                ' first Count entries of its group.
                If changeOffset >= 0 AndAlso changeOffset <= 11 Then
                    'tcsnet
                    For i As Integer = 0 To controllerSetting.TcsNetCount - 1
                        ' The edited entry's own index is skipped, so re-entering a row's
                        ' unchanged number is not reported as a clash.
                        If i <> changeOffset Then
                            If controllerSetting.TcsNetInterface(i).InterfaceNo = address Then
                                isSame = True
                                Exit For
                            End If
                        End If
                    Next i
                ElseIf changeOffset >= 12 AndAlso changeOffset <= 19 Then
                    'iokit
                    For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
                        If i <> changeOffset - 12 Then
                            If CType(Settings.IOKitSettings(i), RelayInterface).InterfaceNo = address Then
                                isSame = True
                                Exit For
                            End If
                        End If
                    Next i
                ElseIf changeOffset >= 51 AndAlso changeOffset <= 58 Then
                    'デジタルIO
                    For i As Integer = 0 To controllerSetting.DigitalIOCount - 1
                        If i <> changeOffset - 51 Then
                            If controllerSetting.DigitalIOInterface(i).InterfaceNo = address Then
                                isSame = True
                                Exit For
                            End If
                        End If
                    Next i
                ElseIf changeOffset >= 20 AndAlso changeOffset <= 50 Then
                    'pulse
                    If Settings.CountryType = CountryTypes.China Then
                        ' In China the comparison uses the built-in pulse array, bounded by
                        ' ControllerSetting.PulseCount, the same pairing used when setting and
                        ' numbering.
                        For i As Integer = 0 To controllerSetting.PulseCount - 1
                            If i <> changeOffset - 20 Then
                                If Settings.ControllerBuildInSetting.PulseInterface(i).InterfaceNo = address Then
                                    isSame = True
                                    Exit For
                                End If
                            End If
                        Next i
                    Else
                        For i As Integer = 0 To controllerSetting.PulseCount - 1
                            If i <> changeOffset - 20 Then
                                If controllerSetting.PulseInterface(i).InterfaceNo = address Then
                                    isSame = True
                                    Exit For
                                End If
                            End If
                        Next i
                    End If
                Else
                    '制御機内蔵リレー
                    For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                        ' The built-in relay group has no count, so every IOInterface element is
                        ' compared except the one at changeOffset - 59; for example, row 204 skips
                        ' index 1.
                        If Not i = changeOffset - 59 AndAlso Settings.ControllerBuildInSetting.IOInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    Next i
                End If
            Else
                Dim intelligentIndex As Integer
                Dim changeRowIndex As Integer
                Dim serverSetting As ServerSetting
                ' Example: row 241 gives (241 - 206) \ 28 = 1 and 35 Mod 28 = 7, so the TCS group
                ' of IntelligentServerSettings(1) is checked, skipping index 7.
                intelligentIndex = (changeRow - 206) \ 28
                changeRowIndex = (changeRow - 206) Mod 28
                serverSetting = Settings.IntelligentServerSettings(intelligentIndex)
                ' Positions 0-11 are TCS, 12-19 pulse and 20-27 digital IO. For example, row 260
                ' is block 1, position 26, digital IO index 6.
                If changeRowIndex >= 0 AndAlso changeRowIndex <= 11 Then
                    'tcsnet
                    For i As Integer = 0 To serverSetting.TcsNetCount - 1
                        If i <> changeRowIndex Then
                            If serverSetting.TcsNetInterface(i).InterfaceNo = address Then
                                isSame = True
                                Exit For
                            End If
                        End If
                    Next i
                ElseIf changeRowIndex >= 20 AndAlso changeRowIndex <= 27 Then
                    'デジタルIO
                    For i As Integer = 0 To serverSetting.DigitalIOCount - 1
                        If i <> changeRowIndex - 20 Then
                            If serverSetting.DigitalIOInterface(i).InterfaceNo = address Then
                                isSame = True
                                Exit For
                            End If
                        End If
                    Next i
                ElseIf changeRowIndex >= 12 AndAlso changeRowIndex <= 19 Then
                    'pulse
                    For i As Integer = 0 To serverSetting.PulseCount - 1
                        If i <> changeRowIndex - 12 Then
                            If serverSetting.PulseInterface(i).InterfaceNo = address Then
                                isSame = True
                                Exit For
                            End If
                        End If
                    Next i
                End If
            End If
            Return isSame
        End Function

        ''' <summary>
        ''' アドレス重複のチェックする(コンプライアント）
        ''' </summary>
        ''' <param name="changeRow">変更行</param>
        ''' <param name="address">変更後値</param>
        ''' <returns>True:重複　False:重複なし</returns>
        Private Function CheckSameAddressCompliant(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
            Dim isSame As Boolean = False
            Dim changeOffset As Integer

            '制御BOX中の見え方
            Dim controllerSetting As ServerSetting = Settings.CompliantSetting

            '   パルス
            '------------------------------------------------------------------------
            changeOffset = changeRow - 430   '2行目行(Pulse1)

            ' Offsets are measured from 430. Offsets 0 and 1 are the TCS rows and are never
            ' reported. Offsets 2-5 are pulse (index offset - 2) and 6 or more are digital IO
            ' (index offset - 6). A row below 430 gives a negative offset and returns False.
            If changeOffset >= 2 AndAlso changeOffset <= 5 Then
                For i As Integer = 0 To controllerSetting.PulseCount - 1
                    If i <> changeOffset - 2 Then
                        If controllerSetting.PulseInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    End If
                Next i

            ElseIf changeOffset >= 6 Then
                For i As Integer = 0 To controllerSetting.DigitalIOCount - 1
                    If i <> changeOffset - 6 Then
                        If controllerSetting.DigitalIOInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    End If
                Next i
            End If

            Return isSame

        End Function


        ''' <summary>
        ''' アドレス重複のチェックする（WebBased）
        ''' </summary>
        ''' <param name="changeRow">変更行</param>
        ''' <param name="address">変更後値</param>
        ''' <returns>True:重複　False:重複なし</returns>
        Private Function CheckSameAddressWebBased(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
            Dim isSame As Boolean = False

            ' row \ 16 picks the server and row Mod 16 the position. For example, row 37 is server
            ' 2, TCS index 5, and row 45 is server 2, pulse index 1.
            Dim serverSetting As ServerSetting = Settings.ServerSettings(changeRow \ 16)
            Dim changeRowIndex As Integer = changeRow Mod 16

            If changeRowIndex >= 0 AndAlso changeRowIndex <= 7 Then
                'tcs
                For i As Integer = 0 To serverSetting.TcsNetCount - 1
                    If i <> changeRowIndex Then
                        If serverSetting.TcsNetInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    End If
                Next i
            ElseIf changeRowIndex >= 8 AndAlso changeRowIndex <= 11 Then
                'デジタルIO
                For i As Integer = 0 To serverSetting.DigitalIOCount - 1
                    If i <> changeRowIndex - 8 Then
                        If serverSetting.DigitalIOInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    End If
                Next i
            Else
                'pulse
                For i As Integer = 0 To serverSetting.PulseCount - 1
                    If i <> changeRowIndex - 12 Then
                        If serverSetting.PulseInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    End If
                Next i
            End If

            Return isSame
        End Function


        ''' <summary>
        ''' アドレス重複のチェックする(ミドルリモコンBACnet・ゲートウェイ）
        ''' </summary>
        ''' <param name="changeRow">変更行</param>
        ''' <param name="address">変更後値</param>
        ''' <returns>True:重複　False:重複なし</returns>
        Private Function CheckSameAddressBACnet(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
            Dim isSame As Boolean = False

            Select Case Settings.ServerType
                Case ServerTypes.Intelligent
                    Dim serverSetting As ServerSetting = Settings.ServerSettings(1)
                    Dim relative As Integer
                    Dim changeRowIndex As Integer

                    relative = changeRow - 206
                    ' relative Mod 206 equals relative for rows 206 to 411, so positions are
                    ' counted straight from row 206: 0-11 TCS and 20-23 digital IO (index position
                    ' - 20).
                    changeRowIndex = relative Mod 206

                    ' Positions 12-19 reach an empty branch, so any number entered there returns
                    ' False without being checked.
                    If changeRowIndex >= 0 AndAlso changeRowIndex <= 11 Then
                        'tcs
                        For i As Integer = 0 To serverSetting.TcsNetCount - 1
                            If i <> changeRowIndex Then
                                If serverSetting.TcsNetInterface(i).InterfaceNo = address Then
                                    isSame = True
                                    Exit For
                                End If
                            End If
                        Next i
                    ElseIf changeRowIndex >= 12 AndAlso changeRowIndex <= 19 Then
                    ElseIf changeRowIndex >= 20 AndAlso changeRowIndex <= 23 Then

                        For i As Integer = 0 To serverSetting.DigitalIOCount - 1
                            If i <> changeRowIndex - 20 Then
                                If serverSetting.DigitalIOInterface(i).InterfaceNo = address Then
                                    isSame = True
                                    Exit For
                                End If
                            End If
                        Next i
                    End If


                Case Else

                    ' Other server types use the 16-row blocks. Only TCS (positions 0-7) and
                    ' digital IO (8-11) are checked, so pulse positions 12-15 return False.
                    Dim serverSetting As ServerSetting = Settings.ServerSettings(changeRow \ 16)
                    Dim changeRowIndex As Integer = changeRow Mod 16


                    If changeRowIndex >= 0 AndAlso changeRowIndex <= 7 Then
                        'tcs
                        For i As Integer = 0 To serverSetting.TcsNetCount - 1
                            If i <> changeRowIndex Then
                                If serverSetting.TcsNetInterface(i).InterfaceNo = address Then
                                    isSame = True
                                    Exit For
                                End If
                            End If
                        Next i
                    ElseIf changeRowIndex >= 8 AndAlso changeRowIndex <= 11 Then
                        'デジタルIO
                        For i As Integer = 0 To serverSetting.DigitalIOCount - 1
                            If i <> changeRowIndex - 8 Then
                                If serverSetting.DigitalIOInterface(i).InterfaceNo = address Then
                                    isSame = True
                                    Exit For
                                End If
                            End If
                        Next i
                    End If


            End Select

            Return isSame

        End Function


        ''' <summary>
        ''' アドレス重複のチェックする(マルチリモコン）
        ''' </summary>
        ''' <param name="changeRow">変更行</param>
        ''' <param name="address">変更後値</param>
        ''' <returns>True:重複　False:重複なし</returns>
        Private Function CheckSameAddressMultiRemote(ByVal changeRow As Integer, ByVal address As Integer) As Boolean
            Dim isSame As Boolean = False
            '制御BOX中の見え方
            Dim serverSetting As ServerSetting = Settings.ServerSettings(1)

            'tcs
            Dim relative As Integer
            Dim changeRowIndex As Integer

            relative = changeRow - 206
            ' Only TCS positions 0-11 of the 28-row layout from 206 are checked, against
            ' ServerSettings(1). For example, row 210 is compared with every TCS entry except
            ' index 4.
            changeRowIndex = relative Mod 28

            If changeRowIndex >= 0 AndAlso changeRowIndex <= 11 Then

                For i As Integer = 0 To serverSetting.TcsNetCount - 1
                    If i <> changeRowIndex Then
                        If serverSetting.TcsNetInterface(i).InterfaceNo = address Then
                            isSame = True
                            Exit For
                        End If
                    End If
                Next i

            End If

            Return isSame

        End Function

#End Region

    End Class

End Namespace
