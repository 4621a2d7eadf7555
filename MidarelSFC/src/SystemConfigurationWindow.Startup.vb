' Fills the system configuration window from the loaded Settings and prepares its sheets and
' menus. Startup first normalises Settings (a default server entry, version corrections,
' type-dependent definitions), then attaches the sheets' change handlers, then hands each sheet to
' a helper object that writes values from Settings and hides what the system type does not use.
' The _isRun flag is True for the whole population and IsEdited is cleared at the end, so changes
' raised while filling are not treated as user edits. Initialize runs the base setup, autofits the
' populated sheets and removes unavailable or unused operation menu items.
#Region "using"

Imports PSC.Framework.UI.Forms
Imports PSC.Framework.Globalization
Imports PSC.Framework.Globalization.Localizer
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Machine
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms
Imports Midarel.SFC.UI.Forms.Control
Imports PSC.Framework
Imports PSC.Framework.Collections
Imports PSC.Framework.Net
Imports SFC.Uploader.Entity
Imports Midarel.Components
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports GrapeCity.Win.ElTabelleSheet.Extenders.Cut
Imports Midarel.Entity

#End Region

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "fields"

#End Region

#Region "methods"

#Region "public methods"

    Public Sub Startup()
        ' リソースをロード
        LoadResource()

        'サーバ設定は１個デフォルトを作成する
        If Me.Settings.ServerSettings.Count = 0 Then
            SettingUtility.InitializeServerSetting(Me.Settings)
        End If

        'バージョン変換したときに補正が必要なコントロールへの対応
        SettingUtility.CheckCorrectionSetting(Me.Settings)

        Me._isRun = True

        'ヘッダーの内容をSystemTypeに応じて変更
        Dim define = New DefineManager
        define.SetDefine(Me.Settings)

        ''ゾーン表示項目を変更
        Me.ChangeDisplayHeader()

        ''ゾーンテーブルを変更
        Me.ChangeZoneNameTagCaption()

        '入力制限値を変更
        Me.ChangeInputLimitValue()

        ' CellEditor is the editor of the current cell, so the cursor is moved to row 0, column 29
        ' first; the two casts then reach that cell's combo and set its first two item values to 1
        ' and 2 for both group-system types.
        If Me.Settings.SystemType = SystemTypes.GROUPSYSTEM_EX OrElse Me.Settings.SystemType = SystemTypes.GROUPSYSTEM_EX_U Then
            Me.shtSystem.CellPosition = New Position(0, 29)
            DirectCast(Me.shtSystem.CellEditor, SuperiorComboEditor).Items(0).Value = 1
            DirectCast(Me.shtSystem.CellEditor, SuperiorComboEditor).Items(1).Value = 2
        End If

        'ハンドラ接続
        'イベント発生でチェックする機能は個別で。
        AddHandler Me.shtSystem.ValueChanging, AddressOf shtSystem_ValueChanging
        ' Handlers are attached before any sheet receives values below, so they fire during
        ' population while _isRun is True.
        AddHandler Me.shtSystem.ValueChanged, AddressOf shtSystem_ValueChanged
        AddHandler Me.shtServerSetting.ValueChanging, AddressOf shtServerSetting_ValueChanging
        AddHandler Me.shtServerSetting.ValueChanged, AddressOf shtServerSetting_ValueChanged
        AddHandler Me.shtIOKitSetting.ValueChanging, AddressOf shtIOKitSetting_ValueChanging
        AddHandler Me.shtIOKitSetting.ValueChanged, AddressOf shtIOKitSetting_ValueChanged
        AddHandler Me.shtInterfaceAddress.ValueChanging, AddressOf shtInterfaceAddress_ValueChanging
        AddHandler Me.shtInterfaceAddress.ValueChanged, AddressOf shtInterfaceAddress_ValueChanged
        AddHandler Me.shtInterfaceSettingDio.ValueChanging, AddressOf shtInterfaceSettingDio_ValueChanging
        AddHandler Me.shtInterfaceSettingDio.ValueChanged, AddressOf shtInterfaceSettingDio_ValueChanged
        AddHandler Me.shtInterfaceSettingPulse.ValueChanging, AddressOf shtInterfaceSettingPulse_ValueChanging
        AddHandler Me.shtInterfaceSettingPulse.ValueChanged, AddressOf shtInterfaceSettingPulse_ValueChanged
        AddHandler Me.BuiltInIoChannelSheet.ValueChanged, AddressOf BuiltInIoChannelSheet_ValueChanged
        AddHandler Me.shtOutdoor.ValueChanged, AddressOf shtOutdoor_ValueChanged
        AddHandler Me.shtIndoor.ValueChanging, AddressOf shtIndoor_ValueChanging
        AddHandler Me.shtIndoor.ValueChanged, AddressOf shtIndoor_ValueChanged

        ' Corner-header and column-header clicks on the indoor sheet go to separate handlers; the
        ' demand indoor sheet is wired the same way below.
        AddHandler Me.shtIndoor.CornerHeaders.HeaderClick, AddressOf shtIndoor_NoHeaderClick
        AddHandler Me.shtIndoor.ColumnHeaders.HeaderClick, AddressOf shtIndoor_HeaderClick
        AddHandler Me.shtCustom.ValueChanged, AddressOf shtCustom_ValueChanged

        AddHandler Me.DemandIndoorSheet.CornerHeaders.HeaderClick, AddressOf DemandIndoorSheet_NoHeaderClick
        AddHandler Me.DemandIndoorSheet.ColumnHeaders.HeaderClick, AddressOf DemandIndoorSheet_HeaderClick

        'シートの設定
        For Each setting In Me.SettingSheets
            ' Every settings sheet shares the window's message manager and sheet setting; a sheet
            ' keeps its own ExclusionString unless the system default supplies a non-empty one.
            setting.MessageManager = Me.MessageManager
            setting.SheetSetting = Me.SheetSetting
            If Not String.IsNullOrEmpty(Me.SystemDefault.ExclusionString) Then
                setting.ExclusionString = Me.SystemDefault.ExclusionString
            End If
            setting.SystemType = Me.Settings.SystemType
        Next

        'ツリービューに表示を行う
        Me.ZoneTreeView.SelectedNode = Me.ZoneTreeView.Nodes(0)
        ' The first tree node is selected and tagged with the root zone setting; this selected
        ' node is the one later passed to ZoneSetting.Enumerate.
        Me.ZoneTreeView.SelectedNode.Tag = Me.Settings.ZoneSetting

        'デジタル出力の設定

        Dim digital = New DigitalIOSheets(Me.shtInterfaceSettingDio, Me.Settings)
        ' The same digital helper is reused at the SetValue call further down, once the server
        ' combo has chosen the gateway number.
        digital.SetName()
        'コンボボックスにアイテムがなくなっていたら
        '最後尾のアイテムの設定
        digital.CheckComboBoxItem()

        'pulseシート初期化
        Dim pulse = New PulseSheets(Me.shtInterfaceSettingPulse, Me.Settings)
        pulse.SetName()
        pulse.InitializeColumnLayout()

        'システム設定
        Dim systemSheet = New SystemSheets(Me.shtSystem, Me.Settings)
        systemSheet.SetValue()
        systemSheet.ChangeSettingHidden(Me.IsSecretMode)
        Me.ChangeSystemTypeVisible()
        Me.ChangeTabPageVisible()

        '空の場合にデフォルト設定を指定する
        If String.IsNullOrEmpty(Me.FilePath) Then
            If Me.Settings.SystemType = SystemTypes.GROUPSYSTEM_EX Then
                ' Only for a new file (no FilePath) of type GROUPSYSTEM_EX, not GROUPSYSTEM_EX_U,
                ' row 0 column 6 is emptied instead of keeping the value written by SetValue.
                Me.shtSystem.SetValue(0, 6, Nothing)
            End If
        End If

        'Iokit設定
        Dim ioKit = New IOKitSheets(Me.shtIOKitSetting, Me.Settings)
        ioKit.SetValue()

        'サーバー設定
        Dim server = New ServerSheets(Me.shtServerSetting, Me.Settings)
        ' The rows and columns of the system type are shown before the values go in, as a system edit does.
        server.ChangeSettingHidden()
        server.SetValue()

        'インターフェースアドレス設定
        Dim interfaces = New AddressSheets(Me.shtInterfaceAddress, Me.Settings)
        interfaces.SetValue()
        ' The interface rows of the system type are shown from the start, as a server edit does.
        Me.ChangeInterfaceVisible()
        ' The Interface Setting tab's server combo is filled from the start, as a system edit does, and the selected server's
        ' channels go into its rows (a type whose combo lists no server, BACnet, keeps server 1).
        Me.SetServerCombobox()
        digital.SetValue(Me._selectedGatawayNo)

        Me.ChangeServerItem()


        '組込み制御ポート
        Dim builtInIO = New BuiltInIOSheets(Me.BuiltInIoChannelSheet, Me.Settings)
        builtInIO.SetValue()

        '外気設定
        Dim outdoorSheet = New OutdoorSheets(Me.shtOutdoor, Me.Settings)
        outdoorSheet.SetValue()

        ' Outdoor columns are hidden by system type only after the values have been written.
        outdoorSheet.ChangeOutdoorHidden()

        '室内設定
        Me.Settings.ZoneSetting.Enumerate(Me.ZoneTreeView.SelectedNode)

        ' Indoor values are shown from the root zone setting; the IndoorSheets object below, built
        ' with Nothing as its third argument, is used only to hide indoor columns.
        Me.ShowIndoorSetting(Me.Settings.ZoneSetting)

        Dim indoorSheet = New IndoorSheets(Me.shtIndoor, Me.Settings, Nothing)
        indoorSheet.ChangeIndoorHidden()

        Dim customSheet = New CustomSheets(Me.shtCustom, Me.Settings, Nothing)
        customSheet.ChangeCustomHidden()

        '集中コントローラの場合は全部Expand
        If Settings.SystemType = SystemTypes.GROUPSYSTEM_EX Then
            ' Only GROUPSYSTEM_EX expands every tree node; GROUPSYSTEM_EX_U keeps the default
            ' expansion.
            ZoneTreeView.ExpandAll()
        End If

        '末端の場合、スプリットタイプコンボボックスのデータソースを追加する
        Me.shtSystem.CellPosition = New Position(0, 15)
        ' Column 15's combo editor is cloned and each of its items cloned into
        ' _dividTypeComboItems, so the stored list holds item copies rather than the editor's own
        ' items.
        Dim splitType As SuperiorComboEditor = DirectCast(Me.shtSystem.CellEditor.Clone(), SuperiorComboEditor)
        For index As Integer = 0 To splitType.Items.Count - 1
            Me._dividTypeComboItems.Add(splitType.Items(index).Clone())
        Next

        '末端種類による親機アドレスボックス設定
        Select Case Me.Settings.SystemType
            ' Both groups of types run the same steps on column 9's combo.
            Case SystemTypes.SEPARATETYPE,
                SystemTypes.SERIESTYPE
                Me.shtSystem.CellPosition = New Position(0, 9)
                '末端の場合
                splitType = DirectCast(Me.shtSystem.CellEditor.Clone(), SuperiorComboEditor)
                ' On a clone of column 9's editor, item 0's text becomes item 1's text with every
                ' "1" turned into "0"; for example "Unit 1" gives "Unit 0" and "11" gives "00".
                splitType.Items(0).Content = splitType.Items(1).Content.ToString().Replace("1", "0")
                ' When the stored value is 0, the cell shows that derived text; any other value
                ' leaves the cell's text unchanged.
                If CInt(Me.shtSystem.GetValue(0, 9)) = 0 Then
                    Me.shtSystem.SetText(0, 9, splitType.Items(0).Content.ToString())
                End If
            Case SystemTypes.SEPARATETYPE_U,
                SystemTypes.SERIESTYPE_U,
                SystemTypes.CITY_MULTI,
                SystemTypes.CITY_MULTI_VPN
                Me.shtSystem.CellPosition = New Position(0, 9)
                '末端の場合
                splitType = DirectCast(Me.shtSystem.CellEditor.Clone(), SuperiorComboEditor)
                splitType.Items(0).Content = splitType.Items(1).Content.ToString().Replace("1", "0")
                If CInt(Me.shtSystem.GetValue(0, 9)) = 0 Then
                    Me.shtSystem.SetText(0, 9, splitType.Items(0).Content.ToString())
                End If
        End Select

        Dim defList As New List(Of ResourceItem)
        Dim resultDataItem As New List(Of ResourceItem)
        ' If the combo has no data source or one that is not a List(Of ResourceItem), defList
        ' stays empty and the combo ends up bound to an empty list.
        Dim demandcomb = TryCast(Me.DemandIndoorComboBox.DataSource, List(Of ResourceItem))
        If demandcomb IsNot Nothing Then
            defList = demandcomb
        End If

        ' Filter by type: CITY_MULTI_VPN, and SERIESTYPE with a VPN server, drop only value 3;
        ' every other case drops 1, 2 and 3. Items valued 0 to 4 keep 0, 1, 2, 4 in the first case
        ' and 0, 4 otherwise.
        For Each resItem As ResourceItem In defList
            If Settings.SystemType = SystemTypes.CITY_MULTI_VPN Then
                Select Case Convert.ToInt32(resItem.Value)
                    Case 3
                        Continue For
                End Select
            ElseIf Settings.SystemType = SystemTypes.SERIESTYPE AndAlso Settings.ServerType = ServerTypes.VPN Then
                Select Case Convert.ToInt32(resItem.Value)
                    Case 3
                        Continue For
                End Select
            Else
                Select Case Convert.ToInt32(resItem.Value)
                    Case 1, 2, 3
                        Continue For
                End Select
            End If
            resultDataItem.Add(resItem)
        Next
        ' A new list is bound, so the original data source list is not modified.
        Me.DemandIndoorComboBox.DataSource = resultDataItem


        'オプションのセントラルアドレスチェック
        Me.ToolCentralAddressToolStripMenuItem.Checked = Me.Settings.OptionSetting.CentralAddresCheck

        'メニューの表示状態を変化
        Me.ChangeMenuItemVisible()

        Me.ChangeDemandSheet()
        Me.ChangeControlCommunicationSheets()
        Me._isChangeControlIndoor = True
        ' Each ControlIndoor sheet's kind (Demand to General, 1 to 6, in the order of ControlIndoorSheets), which ControlIndoorSheets reads from its Tag.
        For index As Integer = 0 To Me.ControlIndoorSheets.Length - 1
            Me.ControlIndoorSheets(index).Tag = CType(index + 1, ControlSheetTypes)
        Next
        Me.ChangeControlIndoorSheets()

        ' One zone name dialog is created here and shares this window's Settings object.
        Me._treeDialog = New ZoneNameDialog()
        Me._treeDialog.Settings = Me.Settings

        Me.UpdateTreeDisplay()

        Me.SetSystemInformation()
        Me.ChangeSystemTypeVisibleAfterStartup()

        Me.ChangeSecretModeVisible()

        ' _isRun goes back to False only after every sheet, the tree and the system information
        ' have been filled.
        Me._isRun = False

        ' データを設定した後のイベントは考慮しない
        Me.IsEdited = False
    End Sub

#End Region

#Region "protected methods"

    ''' <summary>
    ''' Base initialization runs first so the sheets exist before they are sized.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        ' サイズを自動調整
        For Each setting In Me.SettingSheets
            ' Sheets with no rows are skipped.
            If setting.MaxRows > 0 Then
                Try
                    ' Reentrant is turned off and BeginOperation is called around autofitting; the
                    ' Finally block calls EndOperation and restores Reentrant to True even if
                    ' autofitting throws.
                    setting.Reentrant = False
                    setting.BeginOperation()
                    setting.AutofitRowHeightFix()

                    Select Case True
                        Case setting.Equals(Me.shtServerSetting)

                            ' Only the server sheet turns Reentrant back on before its column
                            ' widths are autofitted.
                            setting.Reentrant = True
                            setting.AutofitColumnWidth()
                        Case setting.Equals(Me.shtIndoor)
                            setting.AutofitColumnWidth()
                            ' The indoor sheet additionally fits its model name column through an
                            ' IndoorSheets helper that is given no third argument.
                            Dim indoorSheet = New IndoorSheets(Me.shtIndoor, Me.Settings, Nothing)
                            indoorSheet.AutoFitColumnModelName()
                        Case Else
                    End Select

                Finally
                    setting.EndOperation()
                    setting.Reentrant = True
                End Try

            End If

        Next

        ' Unavailable items are collected first and removed in a second loop, because removing
        ' from DropDownItems while a For Each walks it would break the enumeration.
        Dim removeMenuItemList = New List(Of ToolStripItem)
        For Each item As ToolStripItem In OperationToolStripMenuItem.DropDownItems
            If item.Available Then
            Else
                removeMenuItemList.Add(item)
            End If
        Next
        For Each item As ToolStripItem In removeMenuItemList
            Me.OperationToolStripMenuItem.DropDownItems.Remove(item)
        Next

        ' The operation menu is disabled when every item in it was unavailable and removed.
        OperationToolStripMenuItem.Enabled = OperationToolStripMenuItem.DropDownItems.Count > 0

        ' The zone add, edit and delete items and their separator are always removed from the
        ' indoor operation menu, whatever their availability.
        OperationIndoorToolStripMenuItem.DropDownItems.Remove(OperationIndoorZoneAddToolStripMenuItem)
        OperationIndoorToolStripMenuItem.DropDownItems.Remove(OperationIndoorZoneEditToolStripMenuItem)
        OperationIndoorToolStripMenuItem.DropDownItems.Remove(OperationIndoorZoneDeleteToolStripMenuItem)
        OperationIndoorToolStripMenuItem.DropDownItems.Remove(ToolStripSeparator8)

    End Sub

#End Region

#End Region

End Class
