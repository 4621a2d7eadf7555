' Lists custom and generic indoor units, one row each, and keeps each row's IndoorSetting in its
' Tag. Each row shows the model, outdoor unit name, SDD flag, power meter channel, FileWrite value
' and outdoor unit number. SetValue builds the rows, assigns fixed outdoor numbers through
' GetCustomOutdoorNo and calls ChangePowerMeterChannelItem to build each row's channel choices.
' NumberingSerialNoMissing then reads the rows' Tags and gives rows whose outdoor number is 0 the
' next free number within their server. It saves each server's last number back as a
' comma-separated string. ChangeCustomHidden hides the channel column for some system types.
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility
Imports PSC.Framework.UI.Forms.Control.AbstractSheet

Namespace Sheets
    ''' <summary>
    ''' カスタムシートクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CustomSheets
        Inherits AbstractSheets

        '外機番号が決まっている（制御器直接）
        '汎用制御器は62
        Private Const OutdoorNoGeneralPurpose As Integer = 62
        '熱交換機インタフェースは63
        Private Const OutdoorNoHeatExchange As Integer = 63
        'カスタム室内機は61
        Private Const OutdoorNoCustomIndoor As Integer = 61

        '親機外機構成
        Private Const OutdoorMaxParentUnit As Integer = 48

        '親機外機構成タッチスクリーン
        '最新版対応 48→512
        Private Const OutdoorMaxParentUnitTsc As Integer = 512

        '親機外機構成制御器直接
        Private Const OutdoorMaxParentUnitCm As Integer = 48

        'タッチスクリーンの機器は外機番号0
        Private Const OutdoorNoTouchScreenCT As Integer = 0

#Region "インスタンス変数"
        ''' <summary>
        ''' Equipment catalog that SetValue uses to turn a model type and capacity number into
        ''' indoor and outdoor capacity entries.
        ''' </summary>
        Private _equipment As Midarel.Entity.EquipmentEntity
#End Region

        ''' <summary>
        ''' リソースシートを管理する<see cref="CustomSheets"/>クラスの新しいインスタンスを初期化します
        ''' </summary>
        ''' <param name="sheets">加载器信息的<see cref="Midarel.SFC.UI.Forms.Control.SettingSheet"/></param>
        ''' <param name="settings">设定情报的<see cref="Midarel.Entity.Settings"/></param>
        ''' <param name="equipment">设备情报的<see cref="Midarel.Entity.EquipmentEntity"/></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings, ByVal equipment As Midarel.Entity.EquipmentEntity)
            MyBase.New(sheets, settings)
            _equipment = equipment
        End Sub

        ''' <summary>
        ''' 各値をシートにセットします
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub SetValue()
            Try
                '操作開始
                BeginOperation()

                'シート行数をクリアする
                Me.Sheets.MaxRows = 0

                Dim row As Integer

                For Each setting As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList
                    'カスタムまたは汎用のみ表示
                    If Not setting.IsCustom AndAlso Not setting.IsGeneric Then Continue For

                    'シートに関連付ける
                    Me.Sheets.MaxRows += 1
                    row = Me.Sheets.MaxRows - 1
                    ' The Tag must be set before ChangePowerMeterChannelItem, which reads the
                    ' IndoorSetting back from it.
                    Me.Sheets.Rows(row).Tag = setting

                    '台数
                    Me.Sheets.SetValue(3, row, setting.PowerMeterChannel)

                    'パワーメータチャネル状態セルの変更
                    ChangePowerMeterChannelItem(row)

                    'シートに内容をセット
                    Me.Sheets.SetValue(0, row, setting.ModelID)   'モデル
                    ' Column 1 stays empty when either capacity lookup fails. For generic models,
                    ' the model name replaces the outdoor unit name whenever the indoor capacity
                    ' is found.
                    Dim indoorCapacity As Midarel.Entity.IndoorCapacity = _equipment.GetIndoorCapacity(setting.ModelType, setting.CapacityNo)
                    If indoorCapacity IsNot Nothing Then

                        Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = _equipment.GetOutdoorCapacity(setting.UnitType, indoorCapacity.OutdoorNo)
                        If outdoorCapacity IsNot Nothing Then
                            Me.Sheets.SetValue(1, row, outdoorCapacity.Name)
                        End If
                        If setting.ModelType = ModelTypes.Generic Then
                            Me.Sheets.SetValue(1, row, setting.ModelName)
                        End If
                    End If

                    ' The system type chooses the outdoor number: 61, 62 or 63 from
                    ' GetCustomOutdoorNo, or 0 for a touchscreen system on the newer version. For
                    ' any other system type, OutdoorUnitNo keeps its current value. Rows left at 0
                    ' are the ones NumberingSerialNoMissing fills later.
                    Select Case Settings.SystemType
                        Case SystemTypes.Compliant4U, SystemTypes.Compliant36, SystemTypes.CheckSheet36, SystemTypes.CheckSheetPAC
                            setting.OutdoorUnitNo = GetCustomOutdoorNo(setting.ModelType)
                        Case SystemTypes.CmbLite, SystemTypes.Touchscreen
                            setting.OutdoorUnitNo = GetCustomOutdoorNo(setting.ModelType)
                            If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                                'タッチスクリーンの機種は外機番号0
                                setting.OutdoorUnitNo = OutdoorNoTouchScreenCT
                            End If
                        Case SystemTypes.PAC_IF
                            setting.OutdoorUnitNo = GetCustomOutdoorNo(setting.ModelType)
                        Case SystemTypes.USB_IF
                            setting.OutdoorUnitNo = GetCustomOutdoorNo(setting.ModelType)
                        Case SystemTypes.HC06
                            setting.OutdoorUnitNo = GetCustomOutdoorNo(setting.ModelType)
                    End Select

                    'SDD使用フラグ
                    '使用を設定
                    Me.Sheets.SetValue(2, row, 1)

                    '区分
                    Me.Sheets.SetValue(4, row, setting.FileWrite)

                    '外機番号
                    Me.Sheets.SetValue(5, row, setting.OutdoorUnitNo)

                Next
            Finally
                '操作終了
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' カスタムの外機番号を取得する
        ''' </summary>
        ''' <param name="modelType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCustomOutdoorNo(ByVal modelType As ModelTypes) As Integer
            '外機番号が決まっている（制御器直接）
            Select Case modelType
                ' GeneralPurpose and Generic map to 62, HeatExchange to 63, and every other model
                ' type to 61, so the result is never 0.
                Case ModelTypes.GeneralPurpose, ModelTypes.Generic  'カスタム室内機 汎用
                    Return OutdoorNoGeneralPurpose
                Case ModelTypes.HeatExchange    'カスタム室内機 熱交
                    Return OutdoorNoHeatExchange
                Case Else
                    Return OutdoorNoCustomIndoor                'カスタム室内機
            End Select
        End Function

        ''' <summary>
        ''' 外機連番の欠番補った連番を設定する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub NumberingSerialNoMissing()

            Dim outdoorNumbersString As String
            Dim outdoorNumbers() As String

            Dim outdoorNumberDictionary As Dictionary(Of Integer, Integer)
            Dim outdoorUnitNumberDictionary As Dictionary(Of Integer, List(Of Integer))

            ' serverMax is how many per-server last numbers are expected. outdoorNoMax is the
            ' highest number the search may assign: 512 for Touchscreen and CmbLite, 48 otherwise.
            Dim serverMax As Integer = 0
            Dim outdoorNoMax As Integer = 0

            '基本情報から各最大値を取得する
            'システムの種類を元に、サーバー台数、系統台数、外機台数を設定する

            '合計台数取得
            Select Case Settings.SystemType
                Case SystemTypes.Touchscreen, SystemTypes.CmbLite
                    serverMax = 1
                    outdoorNoMax = OutdoorMaxParentUnitTsc
                Case SystemTypes.Compliant4U, SystemTypes.Compliant36, _
                    SystemTypes.CheckSheet36, SystemTypes.CheckSheetPAC
                    serverMax = 1
                    outdoorNoMax = OutdoorMaxParentUnitCm
                Case SystemTypes.Ontime
                    serverMax = Settings.ServerSettings.Count
                    outdoorNoMax = OutdoorMaxParentUnit
                Case Else
                    serverMax = Settings.ServerSettings.Count
                    outdoorNoMax = OutdoorMaxParentUnit

            End Select

            '外機設定情報取得
            '辞書に最終外機連番を設定する
            outdoorNumberDictionary = New Dictionary(Of Integer, Integer)

            ' LastOutdoorUnitNo holds one last assigned number per server, comma-separated in
            ' server order; for example, "12,3" covers servers 0 and 1.
            outdoorNumbersString = Settings.OptionSetting.LastOutdoorUnitNo
            outdoorNumbers = outdoorNumbersString.Split(","c)

            Dim count As Integer

            ' Stored numbers are used only when there is one per server. Otherwise every server
            ' restarts from 0. The key count covers both the servers and the stored string, and
            ' setting.Server must be one of those keys.
            If outdoorNumbers.Length = serverMax Then
                For count = 0 To outdoorNumbers.Length - 1
                    outdoorNumberDictionary.Add(count, Convert.ToInt32(outdoorNumbers(count)))
                Next
            Else
                For count = 0 To Math.Max(serverMax, outdoorNumbers.Length) - 1
                    outdoorNumberDictionary.Add(count, 0)
                Next

            End If

            '外機設定情報取得
            '外機番号をキーに連番を取得する
            '系統ごとの外機連番リストが設定される
            outdoorUnitNumberDictionary = New Dictionary(Of Integer, List(Of Integer))

            ' Builds, per server, the set of numbers already in use. It holds the LocalSerialNo of
            ' every outdoor setting and, in the next loop, the current outdoor number of each
            ' custom or generic indoor unit, including the fixed 61 to 63 values.
            For Each item As Midarel.Entity.OutdoorSetting In Settings.OutdoorSettings

                If Not outdoorUnitNumberDictionary.ContainsKey(item.Server) Then
                    outdoorUnitNumberDictionary.Add(item.Server, New List(Of Integer))
                End If

                If Not outdoorUnitNumberDictionary.Item(item.Server).Contains(item.LocalSerialNo) Then
                    outdoorUnitNumberDictionary.Item(item.Server).Add(item.LocalSerialNo)
                End If

            Next

            '室内設定情報取得
            '外機番号をキーに連番を取得する
            '系統ごとの外機連番リストが設定される
            For Each item As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList

                'カスタムまたは汎用のみ表示
                If Not item.IsCustom AndAlso Not item.IsGeneric Then Continue For

                If Not outdoorUnitNumberDictionary.ContainsKey(item.Server) Then
                    outdoorUnitNumberDictionary.Add(item.Server, New List(Of Integer))
                End If

                ' Rows still at 0 add 0 to the used set. This blocks nothing, since the search
                ' tries numbers only from 1 upward.
                If Not outdoorUnitNumberDictionary.Item(item.Server).Contains(item.OutdoorUnitNo) Then
                    outdoorUnitNumberDictionary.Item(item.Server).Add(item.OutdoorUnitNo)
                End If

            Next

            '室内機連続チェック
            '合計台数を超えた場合、系統ごとにチェック開始

            Dim baseCount As Integer
            Dim serverCount As Integer

            Dim row As Integer

            Dim setting As Midarel.Entity.IndoorSetting

            ' Rows are read in sheet order, so earlier rows get lower numbers when several share a
            ' server. Every row must already carry its IndoorSetting from SetValue.
            For row = 0 To Me.Sheets.Rows.Count - 1
                setting = CType(Me.Sheets.Rows(row).Tag, Midarel.Entity.IndoorSetting)

                '外機番号が０の場合連番を設定する
                If setting.OutdoorUnitNo = 0 Then
                    'サーバー内系統の外機連番リストをチェックし、空き番号を設定する

                    baseCount = outdoorNumberDictionary.Item(setting.Server)
                    If baseCount > outdoorNoMax Then baseCount = 0

                    serverCount = baseCount


                    ' The search starts just after the server's last number and wraps past
                    ' outdoorNoMax to 1. With last 47, max 48 and 48 and 1 used, it assigns 2.
                    ' Coming back to the start stops the loop and leaves the number at 0. A last
                    ' number of 0, or one above outdoorNoMax, searches 1 to outdoorNoMax once.
                    Do

                        serverCount = serverCount + 1

                        If serverCount > outdoorNoMax Then
                            If baseCount = 0 Then Exit Do

                            '最大数を超えた場合、Ｖ最低0001にする
                            serverCount = 1
                        End If

                        '中断チェック
                        If serverCount = baseCount Then
                            'Ｖ最低0001にするも0001を２重設定している場合の対応
                            Exit Do
                        End If

                        '連番未設定であれば選択された系統に連番を更新する
                        If Not outdoorUnitNumberDictionary.Item(setting.Server).Contains(serverCount) Then
                            ' A free number is written to the cell and to the IndoorSetting,
                            ' marked used so later rows on the same server skip it, and stored as
                            ' the server's last number so the next search starts after it.
                            Me.Sheets.SetValue(5, row, serverCount)
                            setting.OutdoorUnitNo = serverCount
                            outdoorUnitNumberDictionary.Item(setting.Server).Add(serverCount)
                            outdoorNumberDictionary.Item(setting.Server) = serverCount
                            Exit Do
                        End If
                    Loop
                End If


            Next

            ' The string is rebuilt from keys 0 up to the dictionary's count, which matches the
            ' keys added above in order from 0. For {0: 5, 1: 0} it becomes ",5,0", and
            ' Substring(1) drops the leading comma to give "5,0".
            outdoorNumbersString = String.Empty

            For count = 0 To outdoorNumberDictionary.Count - 1
                outdoorNumbersString = outdoorNumbersString & String.Format(",{0}", outdoorNumberDictionary.Item(count).ToString)
            Next
            Settings.OptionSetting.LastOutdoorUnitNo = outdoorNumbersString.Substring(1)
        End Sub


        ''' <summary>
        ''' 台数状態セルの変更
        ''' </summary>
        ''' <param name="row">行番号</param>
        ''' <remarks></remarks>
        Public Sub ChangePowerMeterChannelItem(ByVal row As Integer)

            ' Reads the row's IndoorSetting from its Tag, so the row must be tagged first.
            Dim indoorSetting As Midarel.Entity.IndoorSetting = CType(Me.Sheets.Rows(row).Tag, Midarel.Entity.IndoorSetting)

            '制御器台数を求める
            Dim controllers As New List(Of Midarel.Entity.ServerSetting)

            ' Collects the controllers whose pulse interfaces can carry power meter channels. For
            ' system types not listed, the list stays empty, no channel items are added, and the
            ' cell is set to 0.
            Select Case Settings.SystemType
                Case SystemTypes.CmbLite
                    If Settings.CountryType = CountryTypes.INDIA Then
                        '制御器情報設定
                        controllers.Add(Settings.ControllerSetting)
                    Else
                        controllers.Add(Settings.ControllerSetting)
                        controllers.AddRange(Settings.IntelligentServerSettings)
                    End If
                Case SystemTypes.Touchscreen
                    controllers.Add(Settings.ControllerSetting)
                Case SystemTypes.Compliant4U, _
                    SystemTypes.CheckSheet36, SystemTypes.Compliant36, SystemTypes.CheckSheetPAC
                    controllers.Add(Settings.CompliantSetting)
                Case SystemTypes.Wagon
                    If Settings.SystemSetting.IntegrationServer = Permissions.OFF Then
                        controllers.Add(Settings.WebServerSetting)
                    Else
                        controllers.AddRange(Settings.GatawayServerSettings)
                    End If
            End Select

            '台数
            Dim cellType As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = _
                CType(Me.Sheets.CloneEditor(Me.Sheets.Columns(3)), GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)

            ' flag records whether the row's stored PowerMeterChannel matches one of the channel
            ' items. If none matches, the cell value is set to 0.
            Dim flag As Boolean = False

            Dim items As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)
            For index As Integer = 0 To controllers.Count - 1
                Dim controller As Midarel.Entity.ServerSetting = controllers(index)
                For count As Integer = 0 To controller.PulseCount - 1
                    Dim relay As Midarel.Entity.RelayInterface
                    ' For India on CmbLite or Touchscreen, the pulse interface comes from
                    ' ControllerBuildInSetting instead of the controller, while the loop bound is
                    ' still the controller's PulseCount.
                    If Settings.CountryType = CountryTypes.INDIA Then
                        If Settings.SystemType = SystemTypes.CmbLite OrElse _
                           Settings.SystemType = SystemTypes.Touchscreen Then
                            relay = Settings.ControllerBuildInSetting.PulseInterface(count)

                        Else

                            relay = controller.PulseInterface(count)
                        End If


                    Else
                        relay = controller.PulseInterface(count)
                    End If

                    '台数のチャネル選択
                    For channel As Integer = 0 To relay.Channels.Length - 1
                        Dim c As Midarel.Entity.Channel = relay.Channels(channel)
                        ' Only channels whose IOFunction is PowerMeterChannel become items,
                        ' appended after the items cloned from column 3's editor.
                        If c.IOFunction = IOFunctions.PowerMeterChannel Then
                            'ひとまずjはif系統UniqNoを返す
                            Dim j As Integer
                            If Settings.SystemType = SystemTypes.Wagon Then
                                ' On Wagon the number allows 32 slots per controller and 8 per
                                ' pulse interface, plus the 1-based channel: controller 1,
                                ' interface 2, channel 3 gives 32 + 16 + 3 + 1 = 52. Other systems
                                ' get a relay number from Settings.GetInterfaceUniqueNo.
                                j = index * 4 * 8 + count * 8 + channel + 1
                            Else
                                j = Settings.GetInterfaceUniqueNo(index, count, channel, IFFunctions.Relay)
                            End If
                            '台数の項目を作成する
                            Dim item As New GrapeCity.Win.ElTabelleSheet.Editors.ComboItem
                            item.Content = c.Name
                            item.Value = j
                            cellType.Items.Add(item)

                            If indoorSetting.PowerMeterChannel = j Then
                                flag = True
                            End If
                        End If
                    Next

                Next

            Next

            cellType.Items.AddRange(items.ToArray)

            ' The cloned editor is set on this cell only, so each row can offer its own list of
            ' channels.
            Me.Sheets(3, row).Editor = cellType

            If flag = False Then
                Me.Sheets.SetValue(3, row, 0)
            End If
            ' The cell is disabled after its value is settled, so the channel is shown but cannot
            ' be picked in the sheet.
            Me.Sheets(3, row).Enabled = False

        End Sub

        ''' <summary>
        ''' 各値がシートで変更された場合に各状態をチェックします
        ''' </summary>
        ''' <remarks>各値がシートで変更された場合に各状態をチェックします</remarks>
        Public Sub ChangeCustomHidden()
            Try
                Sheets.BeginOperation()

                ' Only PAC_IF, USB_IF and HC06 hide column 3. Nothing here shows the column again
                ' for other system types.
                Select Case Settings.SystemType
                    Case SystemTypes.PAC_IF, SystemTypes.USB_IF, SystemTypes.HC06
                        '台数非表示
                        Me.Sheets.Columns(3).Hidden = True
                End Select
            Finally
                Sheets.EndOperation()
            End Try
        End Sub

    End Class
End Namespace
