' Fills the server selector and keeps three kinds of numbering consistent with the current system
' configuration: outdoor unit numbers, power-meter pulse inputs and indoor-unit channel
' references. Settings.SystemType drives every method, choosing which server settings (intelligent
' servers, controller, compliant, web or gateway servers) supply the digital IO and pulse
' interfaces. NumberingPowerMeterNo gives free serial numbers to power-meter channels through
' GetPowerMeterSerialNo, whose wrap-around search keeps its position in
' Settings.OptionSetting.LastPowerMeterSerialNo. SetPowerMeterSerialNo then shows those numbers in
' the outdoor and indoor sheets by translating each unit's PowerMeterChannel through
' GetPowerMeterIoNo. The ChangeChannelItem methods clear indoor-unit door-lock, fire-alarm and
' power-meter references that no longer point at a channel with that function, then redraw the
' indoor sheet.
Imports PSC.Framework.Util
Imports Midarel.Entity

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

    ''' <summary>
    '''     サーバーコンボボックスのセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetServerCombobox()
        ' Items are rebuilt from scratch on each call. The system type decides which entries
        ' appear and whether the user may change the selection.
        cmbServer.Items.Clear()
        Select Case Settings.SystemType
            Case Midarel.SystemTypes.Intelligent, Midarel.SystemTypes.Controller, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
                ' Japanese Intelligent systems list one entry per gateway, named from
                ' IntelligentServerSettings. The selector is usable only with at least two
                ' gateways, and its SelectedIndex later picks the server in NumberingPowerMeterNo
                ' and GetPowerMeterIoNo.
                If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.Intelligent Then
                    '' コンボボックスにGW名をセット
                    For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                        cmbServer.Items.Add(Settings.IntelligentServerSettings(i).MasterName)
                    Next i
                    cmbServer.SelectedIndex = 0
                    cmbServer.Enabled = Settings.SystemSetting.GatewayCount > 1
                Else
                    ' Other controller-style systems show two fixed message entries with index 0
                    ' preselected. Switching is allowed only when IOKitCount is above zero.
                    cmbServer.Items.Add(MessageManager.GetMessage(260))
                    cmbServer.Items.Add(MessageManager.GetMessage(254))
                    cmbServer.SelectedIndex = 0

                    '' IOKit台数があれば動作変更可能
                    cmbServer.Enabled = Settings.SystemSetting.IOKitCount > 0
                End If

            ' Compliant and conventional systems have one fixed entry and a locked selector.
            ' _selectedGatawayNo is forced to 0 here.
            Case Midarel.SystemTypes.CompliantSmall, _
                Midarel.SystemTypes.CompliantMiddle, _
                Midarel.SystemTypes.CompliantLarge, _
                Midarel.SystemTypes.CompliantMaster, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
                cmbServer.Items.Add(MessageManager.GetMessage(255))
                _selectedGatawayNo = 0
                cmbServer.SelectedIndex = 0
                cmbServer.Enabled = False

                ' 伝送の場合には、接続台数の表示を行わない
                ServerFlowLayoutPanel.Visible = False

            ' Without an integration server, the single web server is the only entry and
            ' _selectedGatawayNo becomes 0. With one, each gateway server is listed in gateway
            ' order.
            Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
                If Settings.SystemSetting.IntegrationServer <> Midarel.Permissions.Enable Then
                    cmbServer.Items.Add(Settings.WebServerSetting.MasterName)
                    _selectedGatawayNo = 0

                Else
                    For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                        cmbServer.Items.Add(Settings.GatawayServerSettings(i).MasterName)
                    Next i
                    ' _selectedGatawayNo is a 1-based gateway number kept between calls; a value
                    ' past the list falls back to 1. Example: with 3 gateways and a stored 5, it
                    ' becomes 1 and index 0 is selected.
                    If cmbServer.Items.Count < _selectedGatawayNo Then
                        _selectedGatawayNo = 1
                    End If
                End If

                ' The Integer count converts to Boolean, so the block is skipped only for an empty
                ' list. A stored number n selects index n-1, and a stored 0 selects index 0.
                If cmbServer.Items.Count Then
                    If _selectedGatawayNo > 0 Then
                        cmbServer.SelectedIndex = _selectedGatawayNo - 1
                    Else
                        cmbServer.SelectedIndex = _selectedGatawayNo
                    End If
                End If
                cmbServer.Enabled = cmbServer.Items.Count > 1

            ' TouchScreen uses the same gateway selection rules as the integrated web case. The
            ' connection-count panel is shown only when there are at least two gateways to choose
            ' from.
            Case Midarel.SystemTypes.TouchScreen
                For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    cmbServer.Items.Add(Settings.GatawayServerSettings(i).MasterName)
                Next i
                If cmbServer.Items.Count < _selectedGatawayNo Then
                    _selectedGatawayNo = 1
                End If
                If cmbServer.Items.Count Then
                    If _selectedGatawayNo > 0 Then
                        cmbServer.SelectedIndex = _selectedGatawayNo - 1
                    Else
                        cmbServer.SelectedIndex = _selectedGatawayNo
                    End If
                End If
                cmbServer.Enabled = cmbServer.Items.Count > 1
                ServerFlowLayoutPanel.Visible = cmbServer.Enabled

        End Select
    End Sub

    ''' <summary>
    '''     昇順にて採番されたり障NoをLocalSerialNoにセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOutdoorUnitNo()
        ' シリアルNoの再採番
        Settings.ZoneSetting.SetOutdoorLocalSerialNo(Settings.OutdoorSettings, Parameter.EquipmentEntity)
        ' The renumbering above must run first, because multi indoor units copy the outdoor unit's
        ' fresh LocalSerialNo in the loop below.
        Dim sheet As SFC.Sheets.CustomSheets = Nothing
        Dim sheetAble As Boolean = False

        ' The custom sheet is built for every system type but consulted only when sheetAble is
        ' True, which holds just for the four compliant types.
        sheet = New SFC.Sheets.CustomSheets(shtCustom, Settings, Parameter.EquipmentEntity)
        Select Case Settings.SystemType
                Case Midarel.SystemTypes.CompliantLarge, Midarel.SystemTypes.CompliantMaster, Midarel.SystemTypes.CompliantMiddle, Midarel.SystemTypes.CompliantSmall
                    sheetAble = True
        End Select

        '' 屋内機，カスタム・汎用
        For Each indoor As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList()
            ' A multi indoor unit takes the LocalSerialNo of the outdoor unit it connects to.
            ' Otherwise, on compliant systems only, custom or generic units look up their outdoor
            ' number in the custom sheet by model type. All remaining indoor units keep their
            ' current OutdoorUnitNo.
            If indoor.IsMulti Then
                '' 屋内機に接続する屋外機を設定
                Dim outd As Midarel.Entity.OutdoorSetting = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                indoor.OutdoorUnitNo = outd.LocalSerialNo

            ElseIf sheetAble Then
                If indoor.IsCustom OrElse indoor.IsGeneric Then
                    '' 屋内機に接続する屋外機を設定
                    indoor.OutdoorUnitNo = sheet.GetCustomOutdoorNo(indoor.ModelType)
                End If
            End If
        Next
        ' Called only after every indoor unit has its OutdoorUnitNo, so it sees the complete
        ' assignment.
        ChangeOutdoorItem()
    End Sub

    ''' <summary>
    '''     電力用パルス入力番号のセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPowerMeterSerialNo()
        ' The Finally block ends both sheet operations and clears IsRunning even when a cast or
        ' lookup throws part way through the rows.
        Try
            shtOutdoor.BeginOperation()
            shtIndoor.BeginOperation()
            shtOutdoor.IsRunning = True

            '' 屋外機パルス入力の設定
            Dim ioNo As Integer
            For row As Integer = 0 To shtOutdoor.MaxRows - 1
                ' Rows without a tag hold no outdoor unit and are skipped. Every other row's tag
                ' is cast to OutdoorSetting.
                If shtOutdoor.Rows(row).Tag Is Nothing Then
                    Continue For
                End If

                ' Column 12 gets the serial number that the unit's PowerMeterChannel resolves to,
                ' or 0 when no channel is assigned.
                Dim outd As Midarel.Entity.OutdoorSetting = CType(shtOutdoor.Rows(row).Tag, OutdoorSetting)
                ' 入力番号の再採番
                ioNo = GetPowerMeterIoNo(outd.PowerMeterChannel)
                '' パルス入力番号の設定
                shtOutdoor.SetValue(12, row, ioNo)
            Next row

            '' 屋内機パルス入力の設定
            Dim zoneComp As Midarel.Entity.ZoneComposite = CType(ZoneTreeView.SelectedNode.Tag, ZoneComposite)
            ' The indoor sheet helper is bound to the zone selected in the tree, whose tag is cast
            ' to ZoneComposite.
            Dim top As New Midarel.SFC.Sheets.IndoorSheets(shtIndoor, Settings, zoneComp)
            Dim indoor As Midarel.Entity.IndoorSetting
            Dim powerInpuiIoNo As Integer
            For row As Integer = 0 To shtIndoor.MaxRows - 1
                If shtIndoor.Rows(row).Tag Is Nothing Then
                    Continue For
                End If

                indoor = CType(shtIndoor.Rows(row).Tag, Midarel.Entity.IndoorSetting)
                ' Uses the same translation as the outdoor units, with the result written to
                ' column 20. ChangeChildrenValue then runs for the indoor unit of each tagged row.
                powerInpuiIoNo = GetPowerMeterIoNo(indoor.PowerMeterChannel)
                '' パルス入力番号の設定
                shtIndoor.SetValue(20, row, powerInpuiIoNo)
                top.ChangeChildrenValue(indoor)
            Next
        Finally
            shtOutdoor.IsRunning = False
            shtOutdoor.EndOperation()
            shtIndoor.EndOperation()
        End Try
        
    End Sub

    ''' <summary>
    '''     パルス入力の採番
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumberingPowerMeterNo()
        ' Picks the server the same way as GetPowerMeterIoNo, so the numbers assigned here are the
        ' ones that lookup reads later. For US controller-style systems, isZoneController makes
        ' the channels come from ControllerBuildInSetting instead.
        Dim serversetting As Midarel.Entity.ServerSetting = Nothing
        Dim isZoneController As Boolean = False
        Select Case Settings.SystemType
            ' MultiLocal and DualLocal: their server is the controller (the touch screen row of the server sheet).
            Case Midarel.SystemTypes.Intelligent, Midarel.SystemTypes.Controller, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
                If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.Intelligent Then
                    serversetting = Settings.IntelligentServerSettings(cmbServer.SelectedIndex)
                Else
                    serversetting = Settings.ControllerSetting
                    isZoneController = (Settings.CountryType = CountryTypes.US)
                End If

            Case Midarel.SystemTypes.CompliantLarge, _
                Midarel.SystemTypes.CompliantMaster, _
                Midarel.SystemTypes.CompliantMiddle, _
                Midarel.SystemTypes.CompliantSmall, _
                Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
                serversetting = Settings.CompliantSetting
        End Select

        Dim ri As RelayInterface
        ' Only power-meter channels whose serial number is still 0 get a new one. Channels that
        ' are already numbered keep their number, so repeated calls do not renumber them.
        For i As Integer = 0 To serversetting.PulseInterface.Length - 1
            If isZoneController Then
                ri = Settings.ControllerBuildInSetting.PulseInterface(i)
            Else
                ri = serversetting.PulseInterface(i)
            End If
            For Each ch As Channel In ri.Channels
                If ch.IOFunction = IOFunctions.ElectricPowerMeter Then
                    If ch.SerialNo = 0 Then
                        ch.SerialNo = Me.GetPowerMeterSerialNo(serversetting)
                    End If
                End If
            Next
        Next
        ' After numbering, the pulse sheet is rebuilt from Settings for the selected server so it
        ' shows the new serial numbers. Reentrant is off only while that rebuild runs.
        shtInterfaceSettingPulse.Reentrant = False
        Dim pulseSheets As New Midarel.SFC.Sheets.PulseSheets(shtInterfaceSettingPulse, Settings)
        pulseSheets.SetValue(cmbServer.SelectedIndex)
        shtInterfaceSettingPulse.Reentrant = True
    End Sub

    ''' <summary>
    ''' Returns the next free power-meter serial number in 1..max, starting after the last number
    ''' handed out and wrapping to 1, and stores the result in LastPowerMeterSerialNo. Example: with
    ''' max 32, last 30 and 31 in use, 31 is skipped and 32 is returned. On the next call 32 &gt;=
    ''' max resets the start to 0, so the search begins at 1.
    ''' </summary>
    Private Function GetPowerMeterSerialNo(ByVal setting As Midarel.Entity.ServerSetting) As Integer
        '' 既に使われている入力番号をリストアップする
        Dim usedPowerMeterSerialNo As New List(Of Integer)
        Dim ri As RelayInterface
        Dim ch As Channel
        For i As Integer = 0 To setting.PulseInterface.Length - 1
            ri = setting.PulseInterface(i)
            For j As Integer = 0 To ri.Channels.Length - 1
                ch = ri.Channels(j)
                If ch.IOFunction = IOFunctions.ElectricPowerMeter AndAlso ch.SerialNo <> 0 Then
                    usedPowerMeterSerialNo.Add(ch.SerialNo)
                End If
            Next
        Next

        ' Intelligent and Controller systems allow up to 64 numbers; every other type allows 32.
        Dim max As Integer = 0
        Select Case Settings.SystemType
            Case Midarel.SystemTypes.Intelligent, Midarel.SystemTypes.Controller
                max = 64
            Case Else
                max = 32
        End Select

        Dim lastPowerMeterSerialNo As Integer = Settings.OptionSetting.LastPowerMeterSerialNo
        If lastPowerMeterSerialNo >= max Then
            lastPowerMeterSerialNo = 0
        End If
        ' The first pass searches from after the last number up to max, and the second wraps to
        ' 1..last. Together they test each number once.
        For i As Integer = lastPowerMeterSerialNo + 1 To max
            If Not usedPowerMeterSerialNo.Contains(i) Then
                Settings.OptionSetting.LastPowerMeterSerialNo = i
                Return i
            End If
        Next i
        For i As Integer = 1 To lastPowerMeterSerialNo
            If Not usedPowerMeterSerialNo.Contains(i) Then
                Settings.OptionSetting.LastPowerMeterSerialNo = i
                Return i
            End If
        Next i
        ' Reached only when every number from 1 to max is in use. In that case 0 is returned and
        ' LastPowerMeterSerialNo is left unchanged.
        Return 0 '' ここには来ない
    End Function

    ''' <summary>
    '''     PowerMeterChannelをInputNoに変換する
    ''' </summary>
    ''' <param name="powerMeterChannel">CH №</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPowerMeterIoNo(ByVal powerMeterChannel As Integer) As Integer
        ' Channel 0 means no power meter is assigned, and it maps to serial number 0.
        If powerMeterChannel = 0 Then
            Return 0
        End If

        Dim gw As Integer = 0
        Dim i As Integer
        Dim j As Integer
        ' The 1-based channel is split into server (gw), interface (i) and channel (j) indexes
        ' with 8 channels per interface. WebBased packs 32 channels per server and other types 64.
        ' Example: channel 75 gives input 74, which is gw 1, i 1, j 2 normally and gw 2, i 1, j 2
        ' for WebBased.
        Dim powerInput As Integer = powerMeterChannel - 1
        If Settings.SystemType = SystemTypes.WebBased Then
            gw = Convert.ToInt32(NumberUtils.RoundDown(powerInput / 32.0, 0))
            i = Convert.ToInt32(NumberUtils.RoundDown((powerInput Mod 32) / 8.0, 0))
            j = powerInput Mod 32 Mod 8
        Else
            gw = Convert.ToInt32(NumberUtils.RoundDown(powerInput / 64.0, 0))
            i = Convert.ToInt32(NumberUtils.RoundDown((powerInput Mod 64) / 8.0, 0))
            j = powerInput Mod 64 Mod 8
        End If

        ' Only the Case Else branch uses gw, to pick from ServerSettings. The other branches use a
        ' fixed server and only i and j, matching the server choice in NumberingPowerMeterNo.
        Dim serversetting As Midarel.Entity.ServerSetting = Nothing
        Dim isZoneController As Boolean
        Select Case Settings.SystemType
            Case Midarel.SystemTypes.Intelligent, Midarel.SystemTypes.Controller, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
                If Settings.CountryType = CountryTypes.Japan AndAlso Settings.SystemType = SystemTypes.Intelligent Then
                    serversetting = Settings.IntelligentServerSettings(cmbServer.SelectedIndex)
                Else
                    serversetting = Settings.ControllerSetting
                    isZoneController = (Settings.CountryType = CountryTypes.US)
                    '' ZoneController = そのまま1
                End If

            Case Midarel.SystemTypes.CompliantSmall, _
                Midarel.SystemTypes.CompliantMiddle, _
                Midarel.SystemTypes.CompliantLarge, _
                Midarel.SystemTypes.CompliantMaster, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
                serversetting = Settings.CompliantSetting

            Case Else
                serversetting = Settings.ServerSettings(gw)
        End Select

        Dim ri As RelayInterface
        If isZoneController Then
            ri = Settings.ControllerBuildInSetting.PulseInterface(i)
        Else
            ri = serversetting.PulseInterface(i)
        End If
        ' Returns the serial number stored on that channel by NumberingPowerMeterNo. A channel
        ' that was never numbered returns 0.
        Dim ch As Channel = ri.Channels(j)
        Return ch.SerialNo
    End Function

    ''' <summary>
    ''' Builds the list of servers whose interfaces count for channel numbering. Their list position
    ''' gw feeds the channel formula below, so the order must match gateway order.
    ''' </summary>
    Private Sub ChangeChannelItemWebBased()
        Dim serversettingList As New List(Of Midarel.Entity.ServerSetting)
        Select Case Settings.SystemType
            Case Midarel.SystemTypes.Intelligent
                serversettingList.AddRange(Settings.IntelligentServerSettings)

            Case Midarel.SystemTypes.Controller
                serversettingList.Add(Settings.ControllerSetting)

            Case Midarel.SystemTypes.CompliantLarge, _
             Midarel.SystemTypes.CompliantMaster, _
             Midarel.SystemTypes.CompliantMiddle, _
             Midarel.SystemTypes.CompliantSmall
                serversettingList.Add(Settings.CompliantSetting)

            Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
                If Settings.SystemSetting.IntegrationServer = Permissions.Disable Then
                    serversettingList.Add(Settings.WebServerSetting)
                Else
                    serversettingList.AddRange(Settings.GatawayServerSettings)
                End If
        End Select

        ' For each indoor unit, these flags record whether its stored channel still points at a
        ' channel with the matching function. They reset per unit and stop further matching once
        ' set.
        Dim doorLockAccuired As Boolean
        Dim fireAlarmAccuired As Boolean
        Dim powerMeterAccuired As Boolean
        Dim indoor As IndoorSetting
        Dim server As Midarel.Entity.ServerSetting
        Dim gw As Integer
        Dim j As Integer
        Dim ch As Channel
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim opch As Channel
        Dim n As Integer
        Dim o As Integer
        For Each indoor In Settings.ZoneSetting.GetIndoorList()
            doorLockAccuired = False
            fireAlarmAccuired = False
            powerMeterAccuired = False
            ' 入力情報なら
            For gw = 0 To serversettingList.Count - 1
                server = serversettingList(gw)
                For j = 0 To server.DigitalIOCount - 1
                    For k = 0 To server.DigitalIOInterface(j).Channels.Length - 1
                        ch = server.DigitalIOInterface(j).Channels(k)
                        ' Channel numbers are 1-based, with 4 interfaces of 8 channels per server.
                        ' Example: gw 1, interface 2, channel 5 gives (1*4+2)*8+5+1 = 54; pulse
                        ' numbers use the same formula on the pulse interfaces.
                        l = (gw * 4 + j) * 8 + k + 1
                        ' A channel is tested as a fire-alarm input only when the door-lock branch
                        ' does not apply. A match needs both the channel's function and the stored
                        ' number to agree.
                        If Not doorLockAccuired AndAlso ch.IOFunction = IOFunctions.AutoLockInput Then
                            If indoor.DoorLockChannel = l Then
                                doorLockAccuired = True
                            End If
                        ElseIf Not fireAlarmAccuired AndAlso ch.IOFunction = IOFunctions.FireAlarmInput Then
                            If indoor.FireAlarmChannel = l Then
                                fireAlarmAccuired = True
                            End If
                        End If
                    Next
                Next

                For m = 0 To server.PulseCount - 1
                    For n = 0 To server.PulseInterface(m).Channels.Length - 1
                        opch = server.PulseInterface(m).Channels(n)
                        o = (gw * 4 + m) * 8 + n + 1
                        If Not powerMeterAccuired AndAlso opch.IOFunction = IOFunctions.ElectricPowerMeter Then
                            If indoor.PowerMeterChannel = o Then
                                powerMeterAccuired = True
                            End If
                        End If
                    Next
                Next
            Next

            ' References that matched nothing are reset to 0, meaning no channel. Removing or
            ' repurposing an interface channel therefore unassigns it from every indoor unit that
            ' used it.
            If Not doorLockAccuired Then
                indoor.DoorLockChannel = 0
            End If
            If Not fireAlarmAccuired Then
                indoor.FireAlarmChannel = 0
            End If
            If Not powerMeterAccuired Then
                indoor.PowerMeterChannel = 0
            End If
        Next

        ' The indoor sheet is redrawn only when the selected tree node carries a ZoneComposite,
        ' and then every row goes through ChangeChannelItem.
        If TypeOf ZoneTreeView.SelectedNode.Tag Is ZoneComposite Then
            Dim zoneComp As Midarel.Entity.ZoneComposite = CType(ZoneTreeView.SelectedNode.Tag, ZoneComposite)
            Dim top As New Midarel.SFC.Sheets.IndoorSheets(shtIndoor, Settings, zoneComp)
            For i As Integer = 0 To shtIndoor.MaxRows - 1
                top.ChangeChannelItem(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Channels are identified by numbers from Settings.GetInterfaceUniqueNo rather than a local
    ''' formula. The search covers the built-in controller IO, the IO kits, then either the
    ''' controller or each intelligent server.
    ''' </summary>
    Private Sub ChangeChannelItemTouchScreen()
        Dim indoor As IndoorSetting
        Dim doorLockAccuired As Boolean
        Dim fireAlarmAccuired As Boolean
        Dim powerMeterAccuired As Boolean
        Dim i As Integer
        Dim ri As RelayInterface
        Dim j As Integer
        Dim ch As Channel
        Dim uniqueNo As Integer
        Dim k As Integer
        Dim ri2 As Midarel.Entity.IOKitInterface
        Dim l As Integer
        Dim ch2 As Channel
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim ch3 As Midarel.Entity.Channel
        Dim p As Integer
        Dim q As Integer
        Dim ri4 As Midarel.Entity.RelayInterface
        Dim r As Integer
        Dim ch4 As Midarel.Entity.Channel
        Dim s As Integer
        Dim ch5 As Midarel.Entity.Channel
        Dim u As Integer
        Dim v As Integer
        Dim w As Integer
        Dim ch6 As Midarel.Entity.Channel
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim pulseUniqueNo As Integer
        For Each indoor In Settings.ZoneSetting.GetIndoorList()
            doorLockAccuired = False
            fireAlarmAccuired = False
            powerMeterAccuired = False
            For i = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
                ri = Settings.ControllerBuildInSetting.IOInterface(i)
                For j = 0 To ri.Channels.Length - 1
                    ch = ri.Channels(j)
                    ' For built-in IO, the unique number is formed from the interface's
                    ' InterfaceNo made 0-based, with 0 for the other two indexes.
                    uniqueNo = Settings.GetInterfaceUniqueNo(0, 0, ri.InterfaceNo - 1, IFFunctions.DigitalIoInterface)
                    If Not doorLockAccuired AndAlso ch.IOFunction = IOFunctions.AutoLockInput Then
                        If indoor.DoorLockChannel = uniqueNo Then
                            doorLockAccuired = True
                        End If
                    Else
                        If Not fireAlarmAccuired AndAlso ch.IOFunction = IOFunctions.FireAlarmInput Then
                            If indoor.FireAlarmChannel = uniqueNo Then
                                'コントローラの外部入力統一No.
                                fireAlarmAccuired = True
                            End If
                        End If
                    End If
                Next
            Next

            ' IO kits are searched only for door-lock and fire-alarm inputs, so they never satisfy
            ' a power-meter reference.
            For k = 0 To Settings.SystemSetting.IOKitCount - 1
                ri2 = Settings.IOKitSettings(k)
                For l = 0 To ri2.Channels.Length - 1
                    ch2 = ri2.Channels(l)
                    m = Settings.GetInterfaceUniqueNo(k, 0, l, IFFunctions.IOKitIoInterface)
                    If Not doorLockAccuired AndAlso ch2.IOFunction = IOFunctions.AutoLockInput Then
                        If indoor.DoorLockChannel = m Then
                            doorLockAccuired = True
                        End If
                    Else
                        If Not fireAlarmAccuired AndAlso ch2.IOFunction = IOFunctions.FireAlarmInput Then
                            If indoor.FireAlarmChannel = m Then
                                fireAlarmAccuired = True
                            End If
                        End If
                    End If
                Next
            Next

            ' US systems and the Controller, MultiLocal and DualLocal types search the single
            ' controller. For US, pulse channels are read from the built-in controller while the
            ' interface count comes from ControllerSetting.
            If Settings.CountryType = CountryTypes.US OrElse Settings.SystemType = SystemTypes.Controller OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then
                ' ビルトインコントローラ
                For n = 0 To Settings.ControllerSetting.DigitalIOCount - 1
                    For o = 0 To Settings.ControllerSetting.DigitalIOInterface(n).Channels.Length - 1
                        ch3 = Settings.ControllerSetting.DigitalIOInterface(n).Channels(o)
                        p = Settings.GetInterfaceUniqueNo(0, n, o, IFFunctions.ControllerIoInterface)
                        If Not doorLockAccuired AndAlso ch3.IOFunction = IOFunctions.AutoLockInput Then
                            If indoor.DoorLockChannel = p Then
                                doorLockAccuired = True
                            End If
                        Else
                            If Not fireAlarmAccuired AndAlso ch3.IOFunction = IOFunctions.FireAlarmInput Then
                                If indoor.FireAlarmChannel = p Then
                                    fireAlarmAccuired = True
                                End If
                            End If
                        End If
                    Next
                Next
                For q = 0 To Settings.ControllerSetting.PulseCount - 1
                    If Settings.CountryType = CountryTypes.US Then
                        ri4 = Settings.ControllerBuildInSetting.PulseInterface(q)
                    Else
                        ri4 = Settings.ControllerSetting.PulseInterface(q)
                    End If
                    For r = 0 To ri4.Channels.Length - 1
                        ch4 = ri4.Channels(r)
                        s = Settings.GetInterfaceUniqueNo(0, q, r, IFFunctions.ControllerPulseInterface)
                        If Not powerMeterAccuired AndAlso ch4.IOFunction = IOFunctions.ElectricPowerMeter Then
                            If indoor.PowerMeterChannel = s Then
                                powerMeterAccuired = True
                            End If
                        End If
                    Next
                Next
            Else

                ' Otherwise each gateway's intelligent server is searched, and gateway u is passed
                ' to GetInterfaceUniqueNo as u+1. The controller branch passes 0 in that position.
                For u = 0 To Settings.SystemSetting.GatewayCount - 1
                    For v = 0 To Settings.IntelligentServerSettings(u).DigitalIOCount - 1
                        For w = 0 To Settings.IntelligentServerSettings(u).DigitalIOInterface(v).Channels.Length - 1
                            ch5 = Settings.IntelligentServerSettings(u).DigitalIOInterface(v).Channels(w)
                            x = Settings.GetInterfaceUniqueNo(u + 1, v, w, IFFunctions.ControllerIoInterface)
                            If Not doorLockAccuired AndAlso ch5.IOFunction = IOFunctions.AutoLockInput Then
                                If indoor.DoorLockChannel = x Then
                                    doorLockAccuired = True
                                End If
                            Else
                                If Not fireAlarmAccuired AndAlso ch5.IOFunction = IOFunctions.FireAlarmInput Then
                                    If indoor.FireAlarmChannel = x Then
                                        fireAlarmAccuired = True
                                    End If
                                End If
                            End If
                        Next
                    Next
                    For y = 0 To Settings.IntelligentServerSettings(u).PulseCount - 1
                        For z = 0 To Settings.IntelligentServerSettings(u).PulseInterface(y).Channels.Length - 1
                            ch6 = Settings.IntelligentServerSettings(u).PulseInterface(y).Channels(z)
                            pulseUniqueNo = Settings.GetInterfaceUniqueNo(u + 1, y, z, IFFunctions.ControllerPulseInterface)
                            If Not powerMeterAccuired AndAlso ch6.IOFunction = IOFunctions.ElectricPowerMeter Then
                                If indoor.PowerMeterChannel = pulseUniqueNo Then
                                    powerMeterAccuired = True
                                End If
                            End If
                        Next
                    Next
                Next
            End If

            If Not doorLockAccuired Then
                indoor.DoorLockChannel = 0
            End If
            If Not fireAlarmAccuired Then
                indoor.FireAlarmChannel = 0
            End If
            If Not powerMeterAccuired Then
                indoor.PowerMeterChannel = 0
            End If
        Next

        ' Once all indoor units are checked, every indoor sheet row is redrawn for the zone
        ' selected in the tree.
        Dim zoneComp As Midarel.Entity.ZoneComposite = CType(ZoneTreeView.SelectedNode.Tag, ZoneComposite)
        Dim top As New Midarel.SFC.Sheets.IndoorSheets(shtIndoor, Settings, zoneComp)

        For i = 0 To shtIndoor.MaxRows - 1
            top.ChangeChannelItem(i)
        Next
    End Sub

    ''' <summary>
    ''' Applies the same clearing rule as the other variants, but searches only the compliant
    ''' server's digital IO and pulse interfaces. Every unique number is built with server index 0.
    ''' </summary>
    Private Sub ChangeChannelItemCompliant()
        Dim indoor As IndoorSetting
        Dim doorLockAccuired As Boolean
        Dim fireAlarmAccuired As Boolean
        Dim powerMeterAccuired As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim d As Integer
        Dim k As Integer
        Dim l As Integer
        Dim e As Integer
        For Each indoor In Settings.ZoneSetting.GetIndoorList()
            doorLockAccuired = False
            fireAlarmAccuired = False
            powerMeterAccuired = False
            'rmt cvm rmtとdigi、それぞれp39に従って設定すればよい
            '' Digital Io
            For i = 0 To Settings.CompliantSetting.DigitalIOCount - 1
                For j = 0 To Settings.CompliantSetting.DigitalIOInterface(i).Channels.Length - 1
                    d = Settings.GetInterfaceUniqueNo(0, i, j, IFFunctions.ControllerIoInterface)
                    ' Door-lock and fire-alarm inputs share this channel loop. A channel is tested
                    ' as fire alarm only when it is not taken by the door-lock branch.
                    If Not doorLockAccuired AndAlso Settings.CompliantSetting.DigitalIOInterface(i).Channels(j).IOFunction = IOFunctions.AutoLockInput Then
                        If indoor.DoorLockChannel = d Then
                            doorLockAccuired = True
                        End If

                    ElseIf Not fireAlarmAccuired AndAlso Settings.CompliantSetting.DigitalIOInterface(i).Channels(j).IOFunction = IOFunctions.FireAlarmInput Then
                        If indoor.FireAlarmChannel = d Then
                            fireAlarmAccuired = True
                        End If
                    End If
                Next
            Next

            '' Pulse Interface
            For k = 0 To Settings.CompliantSetting.PulseCount - 1
                For l = 0 To Settings.CompliantSetting.PulseInterface(k).Channels.Length - 1
                    ' Pulse channels are numbered with ControllerPulseInterface, so the same
                    ' indexes produce numbers distinct from the digital IO ones above.
                    e = Settings.GetInterfaceUniqueNo(0, k, l, IFFunctions.ControllerPulseInterface)
                    If Not powerMeterAccuired AndAlso Settings.CompliantSetting.PulseInterface(k).Channels(l).IOFunction = IOFunctions.ElectricPowerMeter Then
                        If indoor.PowerMeterChannel = e Then
                            powerMeterAccuired = True
                        End If
                    End If
                Next

            Next

            ' Unmatched references are reset to 0, as in the other variants, before the indoor
            ' sheet rows are redrawn.
            If Not doorLockAccuired Then
                indoor.DoorLockChannel = 0
            End If
            If Not fireAlarmAccuired Then
                indoor.FireAlarmChannel = 0
            End If
            If Not powerMeterAccuired Then
                indoor.PowerMeterChannel = 0
            End If
        Next

        Dim zoneComp As Midarel.Entity.ZoneComposite = CType(ZoneTreeView.SelectedNode.Tag, ZoneComposite)
        Dim top As New Midarel.SFC.Sheets.IndoorSheets(shtIndoor, Settings, zoneComp)

        For m As Integer = 0 To shtIndoor.MaxRows - 1
            top.ChangeChannelItem(m)
        Next
    End Sub
End Class
