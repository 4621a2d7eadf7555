' Drives the server rows of a settings sheet for the selected system type: it decides which rows
' and columns are shown or enabled, copies each ServerSetting into its row, and writes row-header
' captions and default IP addresses back into Settings. Every method works on the sheet and
' Settings held by the base class, and on the row layout the constants fix: row 0 is the server,
' rows 1–8 the gateways, row 9 the touch screen controller, rows 10–13 its local servers and row
' 14 the Compliant server, with row 1 reused by the remote and Wi-Fi types. GetStartRowPosition
' ties the two halves together by telling SetValue which row receives the first ServerSetting.
' ChangeSettingHidden and SetValue each wrap their work in BeginOperation/EndOperation, with
' EndOperation in a Finally block.
Imports System.Windows.Forms
Imports Midarel.SFC.Utility
Imports GrapeCity.Win.ElTabelleSheet

Namespace Sheets

    '''<summary>
    '''設定画面のシステムタイプ：サーバ 用の表示クラスです。
    ''' </summary>
    ''' <remarks>Ver.1.1.1.2 作成</remarks>
    Public Class ServerSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' Index 0 serves two roles: it is the first index of RowHeaders when SetName reads
        ''' captions, and it is the row that the Web type shows and the BACnet type hides.
        ''' </summary>
        Private Const ServerDisplayRow As Integer = 0

        ''' <summary>
        ''' Rows 1 through 8 hold gateways; the Web and BACnet loops show the first GatewayCount of
        ''' them and hide the rest.
        ''' </summary>
        Private Const GatewayDisplayStartRow As Integer = 1

        ''' <summary>
        ''' Also reused as a column index in TouchScreenHiddenCols, where it hides column 8.
        ''' </summary>
        Private Const GatewayDisplayEndRow As Integer = 8

        '''<summary>
        '''Touch Screen 表示位置
        ''' </summary>
        ''' <remarks>Ver.1.1.1.4</remarks>
        Private Const TouchScreenDisplayRow As Integer = 9

        '''<summary>
        '''Local Server 表示開始位置
        ''' </summary>
        ''' <remarks>Ver.1.1.1.2 追加</remarks>
        Private Const LocalServerDisplayStartRow As Integer = 10
        '''<summary>
        '''Local Server 表示終了位置
        ''' </summary>
        ''' <remarks>Ver.1.1.1.2 追加</remarks>
        Private Const LocalServerDisplayEndRow As Integer = 13

        ''' <summary>
        ''' Column indexes used on the touch screen row (9) and the local server rows (10–13) in
        ''' ChangeSettingHiddenTouchScreen: column 4 is disabled on row 9 in every country, and
        ''' columns 5 and 6 are disabled there outside Japan.
        ''' </summary>
        Private Const TouchScreen0SeriesHiddenCol As Integer = 5

        Private Const TouchScreen0SeriesDisabledCol1 As Integer = 4
        Private Const TouchScreen0SeriesDisabledCol2 As Integer = 5
        Private Const TouchScreen0SeriesDisabledCol3 As Integer = 6

        ''' <summary>
        ''' Outside Japan, columns 5 and 6 are enabled on each local server row from 10 to 13,
        ''' whether or not that row is shown.
        ''' </summary>
        Private Const TouchScreen0SeriesEnabledCol1 As Integer = 5
        Private Const TouchScreen0SeriesEnabledCol2 As Integer = 6

        ''' <summary>
        ''' The row constants evaluate to 8 and 9 here, so the list hides columns 0, 1, 8 and 9.
        ''' </summary>
        Private ReadOnly TouchScreenHiddenCols As Integer() = {0, 1, GatewayDisplayEndRow, TouchScreenDisplayRow}

        '''<summary>
        '''Compliant 表示位置
        ''' </summary>
        ''' <remarks>Ver.1.1.1.8 追加</remarks>
        Private Const CompliantDisplayRow As Integer = 14
        ''' <summary>
        ''' Leaves columns 2, 3, 4, 6 and 7 visible on the Compliant row. Column 5 is hidden, even
        ''' though SetValue still writes the fixed value 2 into it.
        ''' </summary>
        Private ReadOnly CompliantHiddenCols As Integer() = {0, 1, 5, 8, 9}

        '''<summary>
        '''BACnet 表示時Hiddenにする列
        ''' </summary>
        ''' <remarks>Ver.1.1.1.8 追加</remarks>
        Private ReadOnly BACnetHiddenCols As Integer() = {0, 1, 7, 8, 9}
        '''<summary>
        '''BACnet 表示時Hiddenにする列(BNIP用条件追加)
        ''' </summary>
        ''' <remarks>Ver.2.1.0.1</remarks>
        Private ReadOnly BACnetHiddenColsAddForNoneJapan As Integer() = {6}
        '''<summary>
        '''BACnet 表示時Hiddenにする列(BNIP用条件追加)
        ''' </summary>
        ''' <remarks>Ver.2.6.1.0</remarks>
        Private ReadOnly BACnetHiddenColsAddForBNIF As Integer() = {5}

        '''<summary>
        '''Chiller Remote 表示位置
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private Const ChillerRemoteDisplayRow As Integer = 1
        '''<summary>
        '''Chiller Remote 表示時Hiddenにする列
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private ReadOnly ChillerRemoteHiddenCols As Integer() = {0, 1, 5, 6, 7, 8, 9}
        '''<summary>
        '''Chiller Remote 表示時Hiddenにする列
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private ReadOnly MultiRemoteHiddenCols As Integer() = {0, 1, 6, 7, 8, 9}
        '''<summary>
        '''WifiControl 表示位置
        ''' </summary>
        ''' <remarks>Ver.2.7.1.0 追加</remarks>
        Private Const WifiControlDisplayRow As Integer = 1
        '''<summary>
        '''WifiControl 表示時Hiddenにする列
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private ReadOnly WifiControlHiddenCols As Integer() = {0, 5, 6, 7, 8}

        ''' <summary>
        ''' Passes the sheet control and settings to the base class; every other member reads them
        ''' through Me.sheets and Me.Settings.
        ''' </summary>
        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' Writes an address into a cell. If CheckAddressString returns null or empty, the cell
        ''' text is set to the "_._._._" pattern instead of a value.
        ''' </summary>
        Private Sub AddressToInputData(ByVal column As Integer, ByVal row As Integer, ByVal address As String)
            Dim checkAddressText As String = StringUtility.CheckAddressString(address)
            If String.IsNullOrEmpty(checkAddressText) Then
                Me.sheets(column, row).Text = "_._._._"
            Else
                Me.Sheets.SetValue(column, row, checkAddressText)
            End If
        End Sub


        '''<summary>
        '''システムタイプ 選択時の表示/非表示の制御を行います。
        ''' </summary>
        ''' <remarks>Ver.1.1.1.8 改造</remarks>
        Public Sub ChangeSettingHidden()
            ' The Finally block guarantees EndOperation runs even if a branch throws, so drawing
            ' on the sheet is always resumed.
            Try
                'シート全体での描画を抑制
                Me.sheets.BeginOperation()

                ' Runs first so that each branch below starts from the same state; the branches
                ' only reveal their own rows and add hidden columns. A system type that no case
                ' matches gets only this call.
                Me.HiddenAll()
                Select Case Me.Settings.SystemType
                        'Touch Screen
                    Case SystemTypes.IntelligentTouchController, SystemTypes.IntelligentTouch, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        'Touch Screen 表示時に行なう
                        Me.ChangeSettingHiddenTouchScreen()

                        'Compliant
                    Case SystemTypes.CompliantSimple, SystemTypes.CompliantAdvance, _
                        SystemTypes.CompliantStandard, SystemTypes.CompliantFlat, _
                        SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        'Compliant 表示時に行なう
                        Me.ChangeSettingHiddenCompliant()

                        'Integration Sever
                    Case SystemTypes.Web
                        'Integration Sever 表示時に行なう
                        Me.ChangeSettingHiddenWebBased()

                        'BACnet
                    Case SystemTypes.BACnet
                        'BACnet 表示時に行なう
                        Me.ChangeSettingHiddenBACnet()

                        'ChillerRemote
                    Case SystemTypes.ChillerRemote
                        'ChillerRemote 表示時に行なう
                        Me.ChangeSettingHiddenChillerRemote()

                        'MultiRemote
                    Case SystemTypes.MultiRemote
                        'MultiRemote 表示時に行なう
                        Me.ChangeSettingHiddenMultiRemote()

                        'WifiControl
                    Case SystemTypes.WifiControl
                        'WifiControl 表示時に行なう
                        Me.ChangeSettingHiddenWifiControl()
                End Select
            Finally
                'シート全体での描画を再開
                Me.sheets.EndOperation()
            End Try
        End Sub

#Region "デフォルト値設定用"
        ''' <summary>
        ''' Copies row-header captions into the MasterName of the matching settings objects, using
        ''' the same row layout that SetValue fills. The first RowHeaders index is always
        ''' ServerDisplayRow (0); the second selects the row.
        ''' </summary>
        Public Sub SetName()
            Select Case Me.Settings.SystemType
                'IntelligentTouchController
                Case SystemTypes.IntelligentTouchController
                    ' The controller's caption comes from row 9. Its intelligent servers take rows
                    ' 10 upward: i = 0 reads row 10 and i = 3 reads row 13, the same rows
                    ' ChangeSettingHiddenTouchScreen reveals.
                    Me.Settings.ControllerSetting.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, TouchScreenDisplayRow).Caption

                    Dim i As Integer
                    For i = 0 To Me.Settings.IntelligentServerSettings.Length - 1
                        Dim server As Midarel.Entity.ServerSetting = Me.Settings.IntelligentServerSettings(i)
                        server.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, TouchScreenDisplayRow + i + 1).Caption
                    Next

                    'IntelligentTouch
                Case SystemTypes.IntelligentTouch
                    Me.Settings.ControllerSetting.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, TouchScreenDisplayRow).Caption

                    'Compliant
                Case SystemTypes.CompliantSimple, SystemTypes.CompliantAdvance, _
                     SystemTypes.CompliantStandard, SystemTypes.CompliantFlat
                    ' Only the four Compliant types are handled here. The Conventional types,
                    ' which share the Compliant row elsewhere, fall to Case Else and read from row
                    ' 0 upward.
                    Me.Settings.CompliantSetting.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, CompliantDisplayRow).Caption

                    'Integration Sever
                Case SystemTypes.Web
                    Dim i As Integer
                    ' For Web, BACnet, ChillerRemote, MultiRemote and every other type,
                    ' ServerSettings(i) takes its caption from row i, starting at 0.
                    For i = 0 To Me.Settings.ServerSettings.Count - 1
                        Dim server As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(i)
                        server.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, i).Caption
                    Next

                    'BACnet
                Case SystemTypes.BACnet
                    Dim i As Integer
                    For i = 0 To Me.Settings.ServerSettings.Count - 1
                        Dim server As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(i)
                        server.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, i).Caption
                    Next
                    'ChillerRemote
                Case SystemTypes.ChillerRemote
                    Dim i As Integer
                    For i = 0 To Me.Settings.ServerSettings.Count - 1
                        Dim server As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(i)
                        server.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, i).Caption
                    Next
                    'MultiRemote
                Case SystemTypes.MultiRemote
                    Dim i As Integer
                    For i = 0 To Me.Settings.ServerSettings.Count - 1
                        Dim server As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(i)
                        server.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, i).Caption
                    Next
                Case Else
                    Dim i As Integer
                    For i = 0 To Me.Settings.ServerSettings.Count - 1
                        Dim server As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(i)
                        server.MasterName = Me.sheets.RowHeaders(ServerDisplayRow, i).Caption
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Fills in default addresses only for the two IntelligentTouch types; every other type is
        ''' left unchanged. Each controller number gets its own address block on the same /24
        ''' subnet.
        ''' </summary>
        Public Sub SetIPAddress()
            If Me.Settings.SystemType = SystemTypes.IntelligentTouchController OrElse Me.Settings.SystemType = SystemTypes.IntelligentTouch Then
                '個別設定
                If Me.Settings.ServerType = ServerTypes.AirServer Then
                    ' The last octet is 69 + ControllerNo - 1, so controller 1 gets octet 69 and
                    ' controller 3 gets 71. This is set only for AirServer.
                    Me.Settings.ControllerSetting.IPAddress = String.Format("192.168.2.{0}", (69 + Me.Settings.SystemSetting.ControllerNo - 1))
                    Me.Settings.ControllerSetting.SubnetMask = "255.255.255.0"
                End If

                Dim i As Integer
                For i = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                    ' Gateways take octet 100 + i + (ControllerNo - 1) * 10. For controller 2,
                    ' gateway 0 gets 110 and gateway 2 gets 112. GatewayCount must not exceed the
                    ' length of IntelligentServerSettings.
                    Me.Settings.IntelligentServerSettings(i).IPAddress = String.Format("192.168.2.{0}", (100 + i + (Me.Settings.SystemSetting.ControllerNo - 1) * 10))
                    Me.Settings.IntelligentServerSettings(i).SubnetMask = "255.255.255.0"
                Next

                For i = 0 To Me.Settings.SystemSetting.IOKitCount - 1
                    ' The octet depends on ControllerNo only, not on i, so every I/O kit of one
                    ' controller receives the same address, for example 94 for controller 2.
                    Me.Settings.IOKitSettings(i).IPAddress = String.Format("192.168.2.{0}", (93 + Me.Settings.SystemSetting.ControllerNo - 1))
                    Me.Settings.IOKitSettings(i).SubnetMask = "255.255.255.0"
                Next
            End If
        End Sub
#End Region


        ''' <summary>
        ''' Fills one sheet row per ServerSetting. It starts at GetStartRowPosition, and row r holds
        ''' ServerSettings(r - start). For example, IntelligentTouch with three settings fills rows
        ''' 9, 10 and 11. If ServerSettings is empty, no row is written.
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                'シート全体での描画を抑制
                Me.sheets.BeginOperation()

                Dim row As GrapeCity.Win.ElTabelleSheet.Row
                ' The start row is evaluated once for the loop bounds and again inside the loop.
                ' Both calls return the same row because SystemType does not change during the
                ' loop.
                For count As Integer = Me.GetStartRowPosition() To Me.GetStartRowPosition() + Me.Settings.ServerSettings.Count - 1

                    '入力上限を超えた場合はループを抜ける
                    If count > (Me.sheets.MaxRows - 1) Then
                        ' Rows beyond the sheet's MaxRows are dropped silently rather than raising
                        ' an index error.
                        Exit For
                    End If

                    row = Me.sheets.Rows(count)

                    ' The first iteration on row 9 or row 14 replaces the list entry with
                    ' ControllerSetting or CompliantSetting. ServerSettings(0) is still needed for
                    ' the loop count but is not shown there.
                    Dim server As Midarel.Entity.ServerSetting = Me.Settings.ServerSettings(count - Me.GetStartRowPosition())
                    ' The touch screen row is the controller and the Compliant row the Compliant server, as SetName, the checks and the file managers read them.
                    If count = TouchScreenDisplayRow AndAlso count = Me.GetStartRowPosition() Then server = Me.Settings.ControllerSetting
                    If count = CompliantDisplayRow AndAlso count = Me.GetStartRowPosition() Then server = Me.Settings.CompliantSetting
                    ' The row's Tag keeps a reference to the settings object it displays.
                    row.Tag = server

                    'Name
                    Me.Sheets.SetValue(0, count, server.Name)

                    'IP Address
                    Me.AddressToInputData(2, count, server.IPAddress)

                    'Subnet Mask
                    Me.AddressToInputData(3, count, server.SubnetMask)

                    'Default Gateway
                    Me.AddressToInputData(4, count, server.DefaultGateway)

                    'TCS Net
                    Select Case Me.Settings.SystemType
                        Case SystemTypes.IntelligentTouch, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: IntelligentTouch's branch (the controller's nets, at least the one its outdoor units need)
                            ' Column 5 (TCS Net) is filled per type: the server's own count with a
                            ' minimum of 1, a fixed 2 for the Compliant and Conventional types, a
                            ' fixed 1 for WifiControl, and for BacSingleAirCon and MultiRemote a
                            ' maximum of 12 plus a number format set before the value is written.
                            Me.Sheets.SetValue(5, count, server.TcsNetCount)
                            Me.SetMinValue(5, count, 1D)
                        Case SystemTypes.CompliantAdvance, SystemTypes.CompliantStandard, _
                             SystemTypes.CompliantFlat, SystemTypes.CompliantSimple, _
                             SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                            ' The fixed value ignores server.TcsNetCount, and no minimum or
                            ' maximum is applied to the cell.
                            Me.Sheets.SetValue(5, count, 2)
                        Case SystemTypes.BACnet
                            If Me.Settings.ServerType = ServerTypes.BacSingleAirCon Then
                                Me.SetMaxValue(5, count, 12D)
                                Me.SetNumberFormat(5, count, 2, 1)

                                Me.Sheets.SetValue(5, count, server.TcsNetCount)
                                Me.SetMinValue(5, count, 1D)
                            Else
                                Me.Sheets.SetValue(5, count, server.TcsNetCount)
                                Me.SetMinValue(5, count, 1D)
                            End If
                        Case SystemTypes.MultiRemote
                            Me.SetMaxValue(5, count, 12D)
                            Me.SetNumberFormat(5, count, 2, 1)
                            Me.Sheets.SetValue(5, count, server.TcsNetCount)
                            Me.SetMinValue(5, count, 1D)
                        Case SystemTypes.WifiControl
                            '常時「1」
                            Me.Sheets.SetValue(5, count, 1)
                        Case Else
                            ' Covers Web, ChillerRemote and IntelligentTouchController. The count
                            ' is written without any minimum or maximum.
                            Me.Sheets.SetValue(5, count, server.TcsNetCount)
                    End Select

                    'Digital I/O
                    Me.Sheets.SetValue(6, count, server.DigitalIOCount)

                    'Pulse
                    Me.Sheets.SetValue(7, count, server.PulseCount)

                    'Address Setting
                    Me.Sheets.SetValue(1, count, server.AddressSettingType)

                    'Proxy
                    Me.Sheets.SetValue(8, count, server.Proxy)

                    'DNS
                    Me.AddressToInputData(9, count, server.Dns)
                Next
            Catch ex As Exception
                ' Rethrows the exception unchanged; the Finally block still resumes drawing.
                Throw
            Finally
                'シート全体での描画を再開
                Me.sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Shows row 0 for the Integration Server and decides, from the IntegrationServer
        ''' permission and GatewayCount, which gateway rows follow it.
        ''' </summary>
        Private Sub ChangeSettingHiddenWebBased()
            Dim locked As Boolean = True
            ' When the IntegrationServer permission is anything but Disable, the counts of row 0
            ' are zeroed in both the settings and the sheet, and the count cells are disabled.
            ' Despite its name, locked = True leaves them enabled.
            If Not Me.Settings.SystemSetting.IntegrationServer = Permissions.Disable Then
                locked = False
                ' Reentrant is turned off only while these three cells are written and turned back
                ' on right after.
                Me.Sheets.Reentrant = False
                Me.Settings.WebServerSetting.TcsNetCount = 0
                Me.Settings.WebServerSetting.DigitalIOCount = 0
                Me.Settings.WebServerSetting.PulseCount = 0
                Me.Sheets.SetValue(5, 0, 0)
                Me.Sheets.SetValue(6, 0, 0)
                Me.Sheets.SetValue(7, 0, 0)
                Me.Sheets.Reentrant = True
            End If
            ' When the permission is Disable, locked stays True: the cells stay enabled and the
            ' stored counts are kept.
            Me.sheets(5, 0).Enabled = locked
            Me.sheets(6, 0).Enabled = locked
            Me.sheets(7, 0).Enabled = locked

            Me.sheets.Rows(0).Hidden = False

            '0991, 0987はgateway +1列数表示
            Dim hidden As Boolean
            ' A gateway row is shown only if it is within GatewayCount and the permission is not
            ' Optional. With GatewayCount 3, rows 1–3 are shown and rows 4–8 hidden; with
            ' Optional, all eight rows are hidden.
            For i As Integer = 1 To GatewayDisplayEndRow
                hidden = True
                If i - 1 < Me.Settings.SystemSetting.GatewayCount AndAlso _
                    Not Me.Settings.SystemSetting.IntegrationServer = Permissions.Optional Then
                    hidden = False
                End If
                Me.sheets.Rows(i).Hidden = hidden
            Next
        End Sub

        ''' <summary>
        ''' Reveals the touch screen row (9) for the IntelligentTouch types, MultiLocal and
        ''' DualLocal, then sets which cells are enabled by controller type, country and server
        ''' type.
        ''' </summary>
        Private Sub ChangeSettingHiddenTouchScreen()
            '行・列非表示
            Me.sheets.Rows(TouchScreenDisplayRow).Hidden = False

            If Me.Settings.SystemType = SystemTypes.IntelligentTouchController Then
                Dim i As Integer
                ' One local server row is revealed per gateway, starting at row 10, so
                ' GatewayCount 2 shows rows 10 and 11.
                For i = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                    Me.sheets.Rows(LocalServerDisplayStartRow + i).Hidden = False
                Next
                '列非表示
                If Me.Settings.CountryType = CountryTypes.Japan Then
                    ' The Japan path applies only to IntelligentTouchController: it hides the
                    ' whole of column 5 and disables only column 4 on row 9.
                    Me.sheets.Columns(5).Hidden = True
                    '行・列Disable
                    Me.sheets(TouchScreen0SeriesDisabledCol1, TouchScreenDisplayRow).Enabled = False
                Else
                    Dim j As Integer
                    For j = LocalServerDisplayStartRow To LocalServerDisplayEndRow
                        Me.sheets(TouchScreen0SeriesEnabledCol1, j).Enabled = True
                        Me.sheets(TouchScreen0SeriesEnabledCol2, j).Enabled = True
                    Next

                    '行・列Disable
                    Me.sheets(TouchScreen0SeriesDisabledCol1, TouchScreenDisplayRow).Enabled = False
                    Me.sheets(TouchScreen0SeriesHiddenCol, TouchScreenDisplayRow).Enabled = False
                    Me.sheets(TouchScreen0SeriesDisabledCol3, TouchScreenDisplayRow).Enabled = False
                End If
            End If
            ' Runs for every touch screen type and adds to the column 5 hidden above; columns 0,
            ' 1, 8 and 9 end up hidden.
            Me.SetHiddenColumns(TouchScreenHiddenCols)
            '2012/02/07 Ver.2.1.3.0 CHI-01 追加（ここから）
            If Me.Settings.CountryType = CountryTypes.Japan AndAlso Me.Settings.SystemType = SystemTypes.IntelligentTouchController Then
                ' Limits the Digital I/O cell on row 9 to 31, but only for a Japanese
                ' IntelligentTouchController.
                Me.SetMaxValue(6, TouchScreenDisplayRow, 31D)
            End If
            '2012/02/07 Ver.2.1.3.0 CHI-01 追加（ここまで）

            '2012/04/11 Ver.2.3.0.0 BR-06 追加
            ' LocalServerの場合、サーバーIPV4設定を初期表示
            If Me.Settings.SystemType = SystemTypes.IntelligentTouch AndAlso Me.Settings.ServerType = ServerTypes.LocalServer Then
                ' Address Setting を有効にする
                Me.sheets(2, TouchScreenDisplayRow).Enabled = True
                ' Enables the IP, subnet and gateway cells of row 9 so that a LocalServer can
                ' enter its own IPv4 settings.
                Me.sheets(3, TouchScreenDisplayRow).Enabled = True
                Me.sheets(4, TouchScreenDisplayRow).Enabled = True
            End If

        End Sub

        '''<summary>
        '''行・列設定
        ''' </summary>
        ''' <remarks>Ver.1.1.1.8 改造</remarks>
        Private Sub ChangeSettingHiddenCompliant()
            '行・列非表示
            Me.sheets.Rows(CompliantDisplayRow).Hidden = False

            ' Shows only row 14 and hides the listed columns. Because SetHiddenColumns never
            ' unhides, columns hidden by earlier steps stay hidden.
            Me.SetHiddenColumns(CompliantHiddenCols)
        End Sub

        '''<summary>
        '''行・列設定
        ''' </summary>
        ''' <remarks>Ver.1.1.1.8 改造</remarks>
        Private Sub ChangeSettingHiddenBACnet()
            ' BACnet hides the server row and shows gateway rows 1..GatewayCount. Unlike the Web
            ' type, the IntegrationServer permission is not checked here.
            Me.sheets.Rows(ServerDisplayRow).Hidden = True

            Dim hidden As Boolean
            For i As Integer = 1 To GatewayDisplayEndRow
                hidden = True
                ' With GatewayCount 2, rows 1 and 2 are shown and rows 3 to 8 hidden.
                If i - 1 < Me.Settings.SystemSetting.GatewayCount Then hidden = False
                Me.sheets.Rows(i).Hidden = hidden
            Next

            ' The base list hides 0, 1, 7, 8 and 9. For a country outside Japan column 6 is added (a
            ' model that gives no country keeps it), and for the BACnet interface (InterWorks) server
            ' column 5 is added.
            Me.SetHiddenColumns(BACnetHiddenCols)
            'Ver.2.1.0.1 BN-04
            If Me.Settings.CountryType <> CountryTypes.Japan AndAlso Me.Settings.CountryType <> CountryTypes.Unknown Then
                ' The lists add up because each call only hides. A non-Japan InterWorks server
                ' ends with 0, 1 and 5–9 hidden, leaving columns 2, 3 and 4.
                Me.SetHiddenColumns(BACnetHiddenColsAddForNoneJapan)
            End If
            'Ver.2.6.1.0 add
            If Me.Settings.ServerType = ServerTypes.BacNetInterWorksServer Then
                Me.SetHiddenColumns(BACnetHiddenColsAddForBNIF)
            End If

        End Sub

        '''<summary>
        '''行・列設定
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private Sub ChangeSettingHiddenChillerRemote()
            '行・列非表示
            Me.sheets.Rows(ChillerRemoteDisplayRow).Hidden = False

            ' Row 1 is the only row revealed. Because GetStartRowPosition returns 0 for this type,
            ' the row shows ServerSettings(1). Columns 2, 3 and 4 stay visible.
            Me.SetHiddenColumns(ChillerRemoteHiddenCols)
        End Sub

        '''<summary>
        '''行・列設定
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private Sub ChangeSettingHiddenMultiRemote()
            '行・列非表示
            Me.sheets.Rows(ChillerRemoteDisplayRow).Hidden = False

            ' Uses the ChillerRemote row constant (1). Compared with ChillerRemote, column 5 also
            ' stays visible, which is the TCS Net cell that SetValue limits to 12.
            Me.SetHiddenColumns(MultiRemoteHiddenCols)
        End Sub

        '''<summary>
        '''行・列設定
        ''' </summary>
        ''' <remarks>Ver.2.4.0.7 追加 BR-03</remarks>
        Private Sub ChangeSettingHiddenWifiControl()
            '行・列非表示
            Me.sheets.Rows(WifiControlDisplayRow).Hidden = False

            ' Row 1 is both the revealed row and the start row, so it shows ServerSettings(0).
            ' Columns 1, 2, 3, 4 and 9 stay visible, and column 5 holds the fixed value 1.
            Me.SetHiddenColumns(WifiControlHiddenCols)
        End Sub

        ''' <summary>
        ''' Maps the system type to the sheet row that SetValue fills first: 9 for the touch screen
        ''' types, 14 for the Compliant and Conventional types, 1 for WifiControl, and 0 for all
        ''' other types.
        ''' </summary>
        Public Function GetStartRowPosition() As Integer
            Select Case Me.Settings.SystemType
                Case SystemTypes.IntelligentTouchController, SystemTypes.IntelligentTouch, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    Return TouchScreenDisplayRow
                Case SystemTypes.CompliantAdvance, SystemTypes.CompliantStandard, _
                     SystemTypes.CompliantFlat, SystemTypes.CompliantSimple, _
                     SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    Return CompliantDisplayRow
                Case SystemTypes.Web
                    Return 0
                Case SystemTypes.BACnet
                    Return 0
                Case SystemTypes.ChillerRemote
                    Return 0
                Case SystemTypes.MultiRemote
                    Return 0
                Case SystemTypes.WifiControl
                    Return 1
                Case Else
                    Return 0
            End Select
        End Function

        '''<summary>
        '''列の非表示設定をするヘルパーメソッド
        ''' </summary>
        ''' <param name="columns">非表示設定を行う列</param>
        ''' <remarks>Ver.1.1.1.8 追加</remarks>
        Private Sub SetHiddenColumns(ByVal columns As Integer())
            ' Only sets Hidden to True and never clears it, so successive calls add up. Any index
            ' outside the column range fails on the Columns indexer.
            For Each col As Integer In columns
                Me.sheets.Columns(col).Hidden = True
            Next
        End Sub
    End Class

End Namespace
