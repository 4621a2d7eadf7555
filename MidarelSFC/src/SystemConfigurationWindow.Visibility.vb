' Fits the settings window's tabs, menus and toolbar buttons to the configured system type, server
' type and country, and keeps edit commands in step with the selected tab and the selection in
' each sheet. ChangeSystemTypeVisible runs once to remove tab pages and hide items, sharing the
' helpers HideZoneTreeView, HideOperationFiltering, HideLevelTreeDisplay and
' ChangeVisibleServerTabControl. ChangeSystemTypeVisibleAfterStartup adds a later step for one
' system and server combination. ChangeMenuItemVisible and the Change…MenuEnabled methods
' recompute availability from the current tab and from the GrapeCity selection blocks. The
' remaining methods rebuild server, interface and unit sheets through the Sheets helper classes,
' all reading the shared Settings object and IsSecretMode.
Option Strict On

Imports Midarel.Entity
Imports Midarel.SFC.General
Imports Midarel.SFC.UI.Forms
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.Commons

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " Private Methods "

#Region "システム設定（システム種別）による表示非表示"
    ''' <summary>
    ''' システム設定（システム種別）による表示非表示を設定します.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeSystemTypeVisible()

        ' Try/Finally makes sure layout is resumed on all three tab controls even if a removal
        ' throws part way through.
        Try
            ' Layout is suspended so that the many removals below do not each trigger a relayout
            ' of the tab controls.
            Me.tabSetting.SuspendLayout()
            Me.tabServer.SuspendLayout()
            Me.ControlCommunicationTabControl.SuspendLayout()

            '今後なくなることはないので先に削除しておく
            ' 要望シートを設定対象にしない
            Me.tabSetting.Controls.Remove(Me.DemandTabPage)

            ' サーバー設定シートをサーバー設定タブへ移動
            If Settings.SystemType <> SystemTypes.CentralControllerBasic OrElse _
               Settings.CountryType <> CountryTypes.USA Then
                ' For every combination except CentralControllerBasic in the USA, the server sheet
                ' moves out of the split container into its own tab page, and the split container
                ' is hidden. Basic in the USA keeps the split layout.
                Me.SplitContainer4.Panel2.Controls.Remove(Me.shtServerSetting)
                Me.ServerSettingTabPage.Controls.Add(Me.shtServerSetting)
                Me.SplitContainer4.Visible = False
            End If

            '***************************
            ' コントローラー以外を削除
            '***************************
            Select Case Settings.SystemType
                ' The Basic and Lite central controllers keep the outdoor demand tab only for Lite
                ' with a BACnet server. Every other combination in this case removes it.
                Case SystemTypes.CentralControllerBasic, _
                     SystemTypes.CentralControllerLite
                    Call Me.HideZoneTreeView()
                    ' 運転設定＞分散および個別設定
                    Me.OperationIndoorNewToolStripMenuItem.Enabled = True
                    ' 要望（外気）タブの表示/非表示を設定
                    If Not (Settings.SystemType = SystemTypes.CentralControllerLite AndAlso _
                            Settings.ServerType = ServerTypes.BACnet) Then
                        Me.DemandTabControl.Controls.Remove(Me.DemandOutdoorTabPage)
                    End If

                    ' With no server configured, the level menu is greyed out, not hidden.
                    If Settings.ServerType = ServerTypes.None Then
                        Me.OperationLevelToolStripMenuItem.Enabled = False
                    End If

                    Call Me.HideOperationFiltering()
                    Me.OperationTreeDisplayToolStripMenuItem.Visible = False

                    Call Me.HideLevelTreeDisplay()

                    'コントローラー通信設定タブ・ゲートウェイ通信設定タブを非表示にする
                    Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Exit Select
                ' For A-control servers exactly one of two things happens. In the USA the outdoor
                ' demand tab is removed. Elsewhere the tab stays and the level menu is disabled.
                Case SystemTypes.A_controlServerBasic, _
                     SystemTypes.A_controlServerLite
                    Call Me.HideZoneTreeView()
                    ' 運転設定＞分散および個別設定
                    Me.OperationIndoorNewToolStripMenuItem.Enabled = True

                    ' コントローラーのメニュー設定
                    If Settings.CountryType = CountryTypes.USA Then
                        Me.DemandTabControl.Controls.Remove(Me.DemandOutdoorTabPage)
                    Else
                        Me.OperationLevelToolStripMenuItem.Enabled = False
                    End If

                    '帳票設定
                    Call Me.HideOperationFiltering()
                    Call Me.HideLevelTreeDisplay()

                    'コントローラー通信設定タブ・ゲートウェイ通信設定タブを非表示にする
                    Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Exit Select
                ' VrfController always removes the outdoor demand tab, whatever the country or
                ' server type.
                Case SystemTypes.VrfController
                    Call Me.HideZoneTreeView()
                    ' 運転設定＞分散および個別設定
                    Me.OperationIndoorNewToolStripMenuItem.Enabled = True

                    ' 要望（外気）タブを削除
                    Me.DemandTabControl.Controls.Remove(Me.DemandOutdoorTabPage)

                    '帳票設定
                    Call Me.HideOperationFiltering()
                    Call Me.HideLevelTreeDisplay()

                    'コントローラー通信設定タブ・ゲートウェイ通信設定タブを非表示にする
                    Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Exit Select
                ' AiController hides the same items as VrfController but keeps the outdoor demand
                ' tab.
                Case SystemTypes.AiController
                    Call Me.HideZoneTreeView()
                    ' 運転設定＞分散および個別設定
                    Me.OperationIndoorNewToolStripMenuItem.Enabled = True

                    '帳票設定
                    Call Me.HideOperationFiltering()

                    ' コントローラーのメニュー設定
                    Call Me.HideLevelTreeDisplay()

                    'コントローラー通信設定タブ・ゲートウェイ通信設定タブを非表示にする
                    Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Exit Select
                ' ZoneController is the only case here that keeps the tree beside the indoor
                ' sheet, because HideZoneTreeView is not called. HideLevelTreeDisplay is not
                ' called either, so the level button and its separator stay visible while only the
                ' tree button is hidden.
                Case SystemTypes.ZoneController
                    '運転設定＞基本運転
                    Me.OperationZoneNameToolStripMenuItem.Visible = False
                    ' The zone tab page is removed because zones are handled through the tree
                    ' instead.
                    Me.tabSetting.Controls.Remove(Me.ZoneTabPage)
                    Me.OperationTreeDisplayToolStripMenuItem.Visible = False
                    Me.TreeDisplayToolStripButton.Visible = False
                    Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False
                    Exit Select
                ' For the cascade master, DemandTabControl is removed from tabSetting. What stays
                ' on the communication tabs then depends on the server type below.
                Case SystemTypes.RemoteControllerCascadeMaster
                    Me.tabSetting.Controls.Remove(Me.ZoneTabPage)
                    Call Me.HideZoneTreeView()
                    Me.tabSetting.Controls.Remove(Me.DemandTabControl)
                    ' 運転設定＞基本運転
                    Me.OperationLevelToolStripMenuItem.Visible = False
                    Me.OperationTreeDisplayToolStripMenuItem.Visible = False
                    Call Me.HideOperationFiltering()
                    Me.OperationZoneNameToolStripMenuItem.Visible = False
                    Call Me.HideLevelTreeDisplay()

                    ' 運転設定＞分散設定および個別設定
                    Me.OperationIndoorNewToolStripMenuItem.Enabled = True

                    'サーバー設定タブの制御
                    Select Case Settings.ServerType
                        ' Modbus and Jcm servers keep every communication and interface tab.
                        Case ServerTypes.Modbus, ServerTypes.Jcm
                            '表示
                        Case ServerTypes.Cbc, ServerTypes.ModbusGateway
                            ' For Cbc and ModbusGateway, secret mode keeps everything. Otherwise
                            ' only the object page of the controller communication tab control
                            ' remains, and the gateway and interface setting pages go.
                            If Not Me.IsSecretMode Then
                                'ゲートウェイ通信設定タブを削除
                                Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)
                                Me.tabServer.Controls.Remove(Me.InterfaceSettingTabPage)

                                'コントローラー通信設定タブのうち通信設定タブ以外を削除
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlLinkTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlPriorityTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlPartnerTabPage)

                                '設定BACnetタブを削除
                                Me.ToolBACnetSettingToolStripMenuItem.Available = False
                            End If
                            Exit Select
                        ' The CM server shows the USB output menu and button in every mode.
                        ' Outside secret mode it removes all four sub-pages of the controller
                        ' communication tab control, while the outer ControlCommunicationTabPage
                        ' is left in tabSetting. ChangeSystemTypeVisibleAfterStartup handles this
                        ' same combination later.
                        Case ServerTypes.CM
                            '自動更新設定メニュー
                            '元あった処理を「Usb出力」と言うメニュー名に変更する（Maker用）
                            Me.FileUsbOutputToolStripMenuItem.Visible = True
                            Me.UsbOutputToolStripButton.Visible = True
                            If Not Me.IsSecretMode Then
                                'ゲートウェイ通信設定タブを削除
                                Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                                'インターフェース設定アドレス設定タブを削除
                                Me.tabServer.Controls.Remove(Me.InterfaceAddressTabPage)
                                ''インターフェース設定設定タブを削除
                                Me.tabServer.Controls.Remove(Me.InterfaceSettingTabPage)

                                'コントローラー通信設定タブの全タブを削除
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlObjectTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlLinkTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlPriorityTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Remove(Me.ControlPartnerTabPage)

                                '設定BACnetタブを削除
                                Me.ToolBACnetSettingToolStripMenuItem.Available = False
                            End If

                            Exit Select
                        ' Any other server type removes both communication pages and the interface
                        ' setting page, whether or not secret mode is on.
                        Case Else
                            'コントローラー通信設定タブ・ゲートウェイ通信設定タブ
                            Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                            Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                            'インターフェース設定設定タブを削除
                            Me.tabServer.Controls.Remove(Me.InterfaceSettingTabPage)

                            '設定BACnetタブを削除
                            Me.ToolBACnetSettingToolStripMenuItem.Available = False
                            Exit Select
                    End Select
                ' The Honeywell controller strips the window down furthest. It removes the
                ' outdoor, zone, indoor, other, demand and communication pages and both interface
                ' pages. The indoor sheet is not moved out of the split container here, because
                ' the indoor page itself is removed.
                Case SystemTypes.HoneyWellController
                    '運転設定
                    Me.OperationLevelToolStripMenuItem.Visible = False
                    Me.OperationTreeDisplayToolStripMenuItem.Visible = False
                    Call Me.HideOperationFiltering()
                    Me.OperationZoneNameToolStripMenuItem.Visible = False

                    '帳票設定
                    Call Me.HideLevelTreeDisplay()

                    Me.OperationOutdoorToolStripMenuItem.Visible = False
                    Me.OperationIndoorToolStripMenuItem.Visible = False

                    '運転設定（基本運転）
                    Me.tabSetting.TabPages.Remove(Me.OutdoorTabPage)
                    Me.tabSetting.TabPages.Remove(Me.ZoneTabPage)
                    Me.tabSetting.TabPages.Remove(Me.IndoorTabPage)
                    '運転設定（その他）
                    Me.tabSetting.TabPages.Remove(Me.OtherTabPage)
                    '要望
                    Me.tabSetting.TabPages.Remove(Me.DemandTabPage)
                    'コントローラー通信設定、ゲートウェイ通信設定
                    Me.tabSetting.TabPages.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.TabPages.Remove(Me.ControlIndoorTabPage)
                    'インターフェース設定（アドレス設定、設定）
                    Me.tabServer.TabPages.Remove(Me.InterfaceAddressTabPage)
                    Me.tabServer.TabPages.Remove(Me.InterfaceSettingTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Exit Select
                ' The Jcm controller keeps the outdoor, indoor and interface address pages but
                ' removes zone, demand, communication and interface setting pages.
                Case SystemTypes.JcmController
                    ' 運転設定(基本運転)
                    Call Me.HideZoneTreeView()
                    Me.OperationLevelToolStripMenuItem.Visible = False
                    Me.OperationTreeDisplayToolStripMenuItem.Visible = False
                    Call Me.HideOperationFiltering()
                    Me.OperationZoneNameToolStripMenuItem.Visible = False

                    '帳票設定
                    Call Me.HideLevelTreeDisplay()

                    'ゾーン、要望
                    Me.tabSetting.TabPages.Remove(Me.ZoneTabPage)
                    Me.tabSetting.TabPages.Remove(Me.DemandTabPage)
                    'コントローラー通信設定、ゲートウェイ通信設定
                    Me.tabSetting.TabPages.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.TabPages.Remove(Me.ControlIndoorTabPage)
                    'インターフェース設定（設定）
                    Me.tabServer.TabPages.Remove(Me.InterfaceSettingTabPage)

                    'BACnetタブを非表示にする
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Exit Select
                ' Siemens hides the same menu items as the Jcm group, but the server tab pages are
                ' removed through ChangeVisibleServerTabControl, and the zone name combobox is
                ' disabled.
                Case SystemTypes.Siemens
                    ' タブ内容などはグループログJCMと同じため非表示設定は追加しない。
                    ' 運転設定(基本運転)
                    Me.OperationLevelToolStripMenuItem.Visible = False
                    Call Me.HideZoneTreeView()
                    Call Me.HideOperationFiltering()

                    Call Me.HideLevelTreeDisplay()

                    ' サーバー設定画面をゾーンコントローラーのものに変更
                    Call Me.ChangeVisibleServerTabControl()

                    ' コントローラー通信設定、ゲートウェイ通信設定非表示
                    Me.tabSetting.Controls.Remove(Me.ControlCommunicationTabPage)
                    Me.tabSetting.Controls.Remove(Me.ControlIndoorTabPage)

                    Me.OperationIndoorNewToolStripMenuItem.Enabled = True
                    Me.ToolBACnetSettingToolStripMenuItem.Available = False

                    Me.cmbZoneName.Enabled = False
                    Exit Select
            End Select

            ' The mail menu state comes from SystemDefault for every system type, after the
            ' per-type hiding. The separator follows the menu's availability so no stray divider
            ' is left behind.
            Me.OperationMailToolStripMenuItem.Enabled = SystemDefault.MailSettingEnabled
            Me.OperationMailToolStripMenuItem.Available = SystemDefault.MailSettingAvailable
            Me.OperationToolStripSeparator2.Available = SystemDefault.MailSettingAvailable

            ' 仕様上非表示のタブはシークレットモード以外では非表示
            If Not (Me.IsSecretMode) Then
                ' The other-settings page is removed after the per-type handling in every mode
                ' except secret mode.
                Me.tabSetting.Controls.Remove(Me.OtherTabPage)
            End If
        Finally
            ' Calling ResumeLayout with no argument also performs any pending layout, so the
            ' removals take effect visibly here.
            Me.tabSetting.ResumeLayout()
            Me.tabServer.ResumeLayout()
            ControlCommunicationTabControl.ResumeLayout()
        End Try
    End Sub

    '2012/07/20 構内設定作成後に実行時に画面にサーバータブ情報を表示するように、
    '           サーバータブタブコントロールでの表示設定関連を関数に切り出し

    ''' <summary>
    ''' サーバー設定画面用のタブコントロールの表示コントロールを
    ''' システム設定（システム種別）を元に行います.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeVisibleServerTabControl()
        ' Only Siemens changes anything here. For any other system type, tabServer is left
        ' untouched.
        Select Case Settings.SystemType
            Case SystemTypes.Siemens
                'インターフェース設定アドレス設定タブを削除
                Me.tabServer.Controls.Remove(Me.InterfaceAddressTabPage)
                'インターフェース設定設定タブを削除
                Me.tabServer.Controls.Remove(Me.InterfaceSettingTabPage)

        End Select
    End Sub

    ''' <summary>
    ''' ツリーを使用しない画面からツリーフレームを非表示にします.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HideZoneTreeView()
        ' The indoor sheet is moved out of the split container's right panel and placed straight
        ' on the indoor tab page. The split container, which still holds the tree, is then hidden,
        ' so the sheet fills the page on its own.
        Me.SplitContainer3.Panel2.Controls.Remove(Me.shtIndoor)
        Me.IndoorTabPage.Controls.Add(shtIndoor)
        Me.SplitContainer3.Visible = False
    End Sub

    ''' <summary>
    ''' 運転設定メニュー＞帳票設定を非表示にします.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HideOperationFiltering()
        '運転設定メニュー
        Me.OperationFilteringToolStripMenuItem.Visible = False

        '帳票フレーム
        Me.tsbMonthlyTenant.Visible = False
    End Sub

    ''' <summary>
    ''' レベル設定/ツリー表示ボタンを非表示にします.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HideLevelTreeDisplay()
        ' The level button, the tree display button and the separator between them are hidden
        ' together, so the toolbar keeps no orphan separator.
        Me.tsbLevel.Visible = False
        Me.TreeDisplayToolStripButton.Visible = False
        Me.ToolStripSeparator2.Visible = False
    End Sub

    ''' <summary>
    ''' This acts only for the cascade master with a CM server outside secret mode, where it calls
    ''' ChangeVisibleDetailSettings. It runs after startup rather than inside
    ''' ChangeSystemTypeVisible. Every other combination does nothing.
    ''' </summary>
    Private Sub ChangeSystemTypeVisibleAfterStartup()
        Select Case Settings.SystemType
            Case SystemTypes.RemoteControllerCascadeMaster
                Select Case Settings.ServerType
                    Case ServerTypes.CM
                        If Not IsSecretMode Then
                            ' ゾーンタブの非表示とグループ設定の再表示
                            Call Me.ChangeVisibleDetailSettings()
                        End If
                End Select
        End Select
    End Sub

#End Region

#Region "メニュー項目の表示非表示併せて実行可否の設定を行います"

    ''' <summary>
    ''' メニュー項目の表示非表示併せて実行可否の設定を行います.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeMenuItemVisible()
        ' tabSetting must have a selected tab, because calling Equals on Nothing throws. The same
        ' holds for the indoor and zone checks below.
        Dim outdoorVisible As Boolean = Me.tabSetting.SelectedTab.Equals(Me.OutdoorTabPage)

        ' The parent outdoor menu is greyed out, while its child commands are made unavailable, so
        ' they drop out of the dropdown instead of showing disabled.
        Me.OperationOutdoorToolStripMenuItem.Enabled = outdoorVisible
        Me.OperationOutdoorNewToolStripMenuItem.Available = outdoorVisible
        Me.OperationOutdoorCopyToolStripMenuItem.Available = outdoorVisible
        Me.OperationOutdoorMultiCopyToolStripMenuItem.Available = outdoorVisible
        Me.OperationOutdoorDeleteToolStripMenuItem.Available = outdoorVisible
        Me.OperationOutdoorInsertToolStripMenuItem.Available = outdoorVisible

        Me.ToolStripSeparator5.Available = outdoorVisible
        Me.tsbOutdoorNew.Available = outdoorVisible
        Me.tsbOutdoorCopy.Available = outdoorVisible
        Me.tsbOutdoorMultiCopy.Available = outdoorVisible
        Me.tsbOutdoorDelete.Available = outdoorVisible
        Me.tsbOutdoorInsert.Available = outdoorVisible

        Dim indoorVisible As Boolean = Me.tabSetting.SelectedTab.Equals(Me.IndoorTabPage)

        Me.OperationIndoorToolStripMenuItem.Enabled = indoorVisible
        Me.OperationIndoorNewToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorCopyToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorMultiCopyToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorDeleteToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorInsertToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorUpToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorDownToolStripMenuItem.Available = indoorVisible
        Me.OperationIndoorClearToolStripMenuItem.Available = indoorVisible

        ' Zone add, edit and delete commands follow the indoor tab only for ZoneController. For
        ' every other system type they stay hidden whichever tab is selected.
        Select Case Settings.SystemType
            Case SystemTypes.ZoneController
                Me.ToolStripSeparator3.Available = indoorVisible
                Me.tsbZoneAdd.Visible = indoorVisible
                Me.tsbZoneEdit.Visible = indoorVisible
                Me.tsbZoneDelete.Visible = indoorVisible
                Me.OperationIndoorZoneAddToolStripMenuItem.Available = indoorVisible
                Me.OperationIndoorZoneEditToolStripMenuItem.Available = indoorVisible
                Me.OperationIndoorZoneDeleteToolStripMenuItem.Available = indoorVisible
                Me.ToolStripSeparator8.Available = indoorVisible
            Case Else
                Me.ToolStripSeparator3.Visible = False
                Me.tsbZoneAdd.Visible = False
                Me.tsbZoneEdit.Visible = False
                Me.tsbZoneDelete.Visible = False
                Me.OperationIndoorZoneAddToolStripMenuItem.Available = False
                Me.OperationIndoorZoneEditToolStripMenuItem.Available = False
                Me.OperationIndoorZoneDeleteToolStripMenuItem.Available = False
                Me.ToolStripSeparator8.Available = False
        End Select
        Me.ToolStripSeparator4.Visible = indoorVisible
        Me.tsbIndoorNew.Visible = indoorVisible
        Me.tsbIndoorCopy.Visible = indoorVisible
        Me.tsbIndoorMultiCopy.Visible = indoorVisible
        Me.tsbIndoorDelete.Visible = indoorVisible
        Me.tsbIndoorInsert.Visible = indoorVisible
        Me.IndoorUpToolStripButton.Visible = indoorVisible
        Me.IndoorDownToolStripButton.Visible = indoorVisible
        Me.IndoorClearToolStripButton.Visible = indoorVisible
        Me.ToolCentralAddressToolStripMenuItem.Available = indoorVisible

        ' ビルコンAC、Lossnay時はクリアが行えない為、非表示
        If Settings.SystemType = SystemTypes.RemoteControllerCascadeMaster AndAlso _
           Settings.ServerType <> ServerTypes.Modbus AndAlso _
           Settings.ServerType <> ServerTypes.CBC AndAlso _
           Settings.ServerType <> ServerTypes.ModbusGateway AndAlso _
           Settings.ServerType <> ServerTypes.CM AndAlso _
           Settings.ServerType <> ServerTypes.Jcm Then
            ' This runs after the indoor items are set above, so it overrides them. For the
            ' cascade master with any server type other than Modbus, CBC, ModbusGateway, CM or
            ' Jcm, clear stays unavailable even on the indoor tab.
            Me.OperationIndoorClearToolStripMenuItem.Available = False
            Me.IndoorClearToolStripButton.Available = False
        End If

        Me.OperationTreeDisplayToolStripMenuItem.Enabled = indoorVisible
        ' The tree dialog may not exist yet. The And only ever turns it off, when it was visible
        ' and the indoor tab is no longer selected, and never shows it.
        If Me._treeDialog IsNot Nothing Then
            Me._treeDialog.Visible = Me._treeDialog.Visible And indoorVisible
        End If

        ' Zone name commands follow the same pattern as outdoor and indoor, keyed on the zone tab.
        Dim zoneNameVisible As Boolean = Me.tabSetting.SelectedTab.Equals(Me.ZoneTabPage)

        Me.OperationZoneNameToolStripMenuItem.Enabled = zoneNameVisible
        Me.OperationZoneNameNewToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameCopyToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameMultiCopyToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameDeleteToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameInsertToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameNumberingToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameUpToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameDownToolStripMenuItem.Available = zoneNameVisible
        Me.OperationZoneNameSetTenantToolStripMenuItem.Available = zoneNameVisible

        Me.ToolStripSeparator6.Visible = zoneNameVisible
        Me.tsbZoneNameNew.Visible = zoneNameVisible
        Me.tsbZoneNameCopy.Visible = zoneNameVisible
        Me.tsbZoneNameMultiCopy.Visible = zoneNameVisible
        Me.tsbZoneNameDelete.Visible = zoneNameVisible
        Me.tsbZoneNameInsert.Visible = zoneNameVisible
        Me.tsbZoneNameNumbering.Visible = zoneNameVisible
        Me.ZoneNameUpToolStripButton.Visible = zoneNameVisible
        Me.ZoneNameDownToolStripButton.Visible = zoneNameVisible
        ' Unlike the other zone name buttons, the tenant button uses Available.
        ' ChangeZoneMenuEnabled later narrows it further by the combobox index.
        Me.ZoneNameSetTenantToolStripButton.Available = zoneNameVisible

        '「ツール」ツールストリップメニューの設定
        'ドロップダウン項目のいずれかが利用可能な場合は活性（利用可）
        'それ以外の場合は非活性（利用不可）に設定する
        Dim result As Boolean = False
        ' The Tools menu is enabled when at least one dropdown entry is Available. That
        ' availability includes the central address item set above and the BACnet item hidden by
        ' ChangeSystemTypeVisible.
        For Each tsmi As System.Windows.Forms.ToolStripMenuItem In Me.ToolToolStripMenuItem.DropDownItems
            If tsmi.Available Then
                result = True
            End If
        Next
        Me.ToolToolStripMenuItem.Enabled = result
    End Sub
#End Region

#Region "外気関連メニュー表示設定"
    ''' <summary>
    ''' 外気関連メニュー表示設定を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeOutdoorMenuEnabled()
        ' A selection counts only if the sheet reports selected rows. The copy, multi-copy, insert
        ' and delete commands all depend on it.
        Dim hasSelection As Boolean = (Me.shtOutdoor.GetSelectedRows().Length <> 0)

        ' -1 marks "no block seen yet". The loop widens topRow and bottomRow to cover every
        ' selection block. For example, blocks on rows 2–3 and row 5 give topRow 2 and bottomRow
        ' 5.
        Dim topRow As Integer = -1
        Dim bottomRow As Integer = -1
        For Each block As Range In Me.shtOutdoor.GetBlocks(BlocksType.Selection)
            If (topRow = -1) OrElse (topRow > block.TopRow) Then
                topRow = block.TopRow
            End If
            If (bottomRow = -1) OrElse (bottomRow < block.BottomRow) Then
                bottomRow = block.BottomRow
            End If
        Next block

        ' Despite its name, canInsert is true when the selection spans more than one row, and it
        ' disables insert and multi-copy. A single selected row 4 gives 4 = 4, so canInsert is
        ' false and both commands are enabled.
        Dim canInsert As Boolean = (topRow <> bottomRow)
        ' Copy needs exactly one selection block. Two separate one-row blocks disable it even
        ' though the selected rows exist.
        Dim canCopy As Boolean = (Me.shtOutdoor.GetBlocks(BlocksType.Selection).Length = 1)

        '運転設定メニュー＞外気
        Me.OperationOutdoorCopyToolStripMenuItem.Enabled = hasSelection And canCopy
        ' Multi-copy and insert both require the whole selection to sit on one row, while delete
        ' needs only some selection.
        Me.OperationOutdoorMultiCopyToolStripMenuItem.Enabled = hasSelection And Not (canInsert)
        Me.OperationOutdoorDeleteToolStripMenuItem.Enabled = hasSelection
        Me.OperationOutdoorInsertToolStripMenuItem.Enabled = hasSelection And Not (canInsert)

    End Sub
#End Region

#Region "室内関連メニュー表示設定"
    ''' <summary>
    ''' 室内関連メニュー表示設定を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeIndoorMenuEnabled()
        Dim hasSelection As Boolean = (Me.shtIndoor.GetSelectedRows().Length <> 0)

        Dim topRow As Integer = -1
        Dim bottomRow As Integer = -1
        For Each block As Range In Me.shtIndoor.GetBlocks(BlocksType.Selection)
            If (topRow = -1) OrElse (topRow > block.TopRow) Then
                topRow = block.TopRow
            End If
            If (bottomRow = -1) OrElse (bottomRow < block.BottomRow) Then
                bottomRow = block.BottomRow
            End If
        Next block

        ' Same span rule as for the outdoor sheet. Rows 3–3 allow insert and multi-copy, and rows
        ' 3–6 do not.
        Dim canInsert As Boolean = (topRow <> bottomRow)
        Dim canCopy As Boolean = (Me.shtIndoor.GetBlocks(BlocksType.Selection).Length = 1)
        ' Up is blocked when the span starts at row 0. Down is blocked when it ends on the last
        ' row, MaxRows − 1. With MaxRows 10, a bottomRow of 9 disables Down.
        Dim canNotUp As Boolean = topRow = 0
        Dim canNotDown As Boolean = bottomRow = Me.shtIndoor.MaxRows - 1

        '運転設定メニュー＞室内
        Me.OperationIndoorCopyToolStripMenuItem.Enabled = hasSelection And canCopy
        Me.OperationIndoorMultiCopyToolStripMenuItem.Enabled = hasSelection And Not (canInsert)
        Me.OperationIndoorDeleteToolStripMenuItem.Enabled = hasSelection
        Me.OperationIndoorInsertToolStripMenuItem.Enabled = hasSelection And Not (canInsert)
        ' Moving rows needs a single selection block that is not already at the sheet edge in that
        ' direction.
        Me.OperationIndoorUpToolStripMenuItem.Enabled = hasSelection And canCopy And Not (canNotUp)
        Me.OperationIndoorDownToolStripMenuItem.Enabled = hasSelection And canCopy And Not (canNotDown)
        ' Clear depends only on the sheet having rows, not on the selection.
        Me.OperationIndoorClearToolStripMenuItem.Enabled = Me.shtIndoor.MaxRows > 0

    End Sub
#End Region

#Region "空調ゾーン名称関連メニュー表示設定を行います"
    ''' <summary>
    ''' 空調ゾーン名称関連メニュー表示設定を行います.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeZoneMenuEnabled()
        ' The zone name sheet uses the same selection-block scheme as the indoor sheet, including
        ' the edge checks for up and down.
        Dim hasSelection As Boolean = (Me.shtZoneNameSetting.GetSelectedRows().Length <> 0)

        Dim topRow As Integer = -1
        Dim bottomRow As Integer = -1
        For Each block As Range In Me.shtZoneNameSetting.GetBlocks(BlocksType.Selection)
            If (topRow = -1) OrElse (topRow > block.TopRow) Then
                topRow = block.TopRow
            End If
            If (bottomRow = -1) OrElse (bottomRow < block.BottomRow) Then
                bottomRow = block.BottomRow
            End If
        Next block

        Dim canInsert As Boolean = (topRow <> bottomRow)
        Dim canCopy As Boolean = (Me.shtZoneNameSetting.GetBlocks(BlocksType.Selection).Length = 1)
        Dim canNotUp As Boolean = topRow = 0
        Dim canNotDown As Boolean = bottomRow = Me.shtZoneNameSetting.MaxRows - 1

        '運転設定メニュー＞空調機名称編集関連メニュー
        Me.OperationZoneNameCopyToolStripMenuItem.Enabled = hasSelection And canCopy
        Me.OperationZoneNameMultiCopyToolStripMenuItem.Enabled = hasSelection And Not (canInsert)
        Me.OperationZoneNameDeleteToolStripMenuItem.Enabled = hasSelection
        Me.OperationZoneNameInsertToolStripMenuItem.Enabled = hasSelection And Not (canInsert)
        Me.OperationZoneNameUpToolStripMenuItem.Enabled = hasSelection And canCopy And Not (canNotUp)
        Me.OperationZoneNameDownToolStripMenuItem.Enabled = hasSelection And canCopy And Not (canNotDown)
        ' Numbering, like clear on the indoor sheet, needs only at least one row.
        Me.OperationZoneNameNumberingToolStripMenuItem.Enabled = Me.shtZoneNameSetting.MaxRows > 0

        'テナント登録の表示非表示設定
        Dim result As Boolean = (Me.cmbZoneName.SelectedIndex = 2)
        ' The tenant command is shown only while the zone name combobox has index 2 selected.
        Me.OperationZoneNameSetTenantToolStripMenuItem.Available = result
        Me.ZoneNameSetTenantToolStripButton.Available = result
        ' The tenant command is enabled only when no tenant names exist yet and at least one
        ' monthly report tenant does.
        Me.OperationZoneNameSetTenantToolStripMenuItem.Enabled = _
            Settings.ZoneNameSetting.TenantNames.Count = 0 AndAlso _
            Settings.ZoneNameSetting.MonthlyReportTenants.Count > 0

    End Sub
#End Region

#Region "コントローラー通信設定"
    ''' <summary>
    ''' コントローラー通信設定の実行可否の設定を行います.
    ''' </summary>
    ''' <param name="deleteButton"></param>
    ''' <param name="sheet"></param>
    ''' <remarks></remarks>
    Private Sub ChangeControlCommunicationEnabled(ByVal deleteButton As Button, ByVal sheet As UI.Forms.Control.SettingSheet)
        ' The caller supplies the delete button and its sheet. The button is enabled exactly when
        ' that sheet has selected rows.
        deleteButton.Enabled = (sheet.GetSelectedRows().Length <> 0)
    End Sub
#End Region

#Region "要望"
    ''' <summary>
    ''' 要望のタブページの表示非表示の設定を行います.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeTabPageVisible()


        ' Only some system types manage the demand tab here. A-control servers outside the USA,
        ' central controllers with no server outside the USA, and every type not listed return
        ' early and leave the tab as it is.
        Select Case Settings.SystemType
            Case SystemTypes.A_controlServerBasic, SystemTypes.A_controlServerLite
                If Settings.CountryType <> CountryTypes.USA Then
                    Exit Sub
                End If
            Case SystemTypes.VrfController, SystemTypes.AiController
                '何もしない

            Case SystemTypes.CentralControllerStandard, SystemTypes.CentralControllerBasic, SystemTypes.CentralControllerLite
                If Settings.ServerType = ServerTypes.None AndAlso _
                   Settings.CountryType <> CountryTypes.USA Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select

        ' 要望
        Me.tabSetting.Controls.Remove(Me.DemandTabPage)


        ' 要望を設定出来るのはデジタル入出力かつ
        ' サーバー設定は1～8なためインターフェースは1台のみ
        For Each server As ServerSetting In Settings.ServerSettings
            ' The demand page is removed first, then added back at the first digital I/O channel
            ' with the Demand function. This avoids adding it twice and leaves it hidden when no
            ' such channel exists.
            For i As Integer = 0 To server.DigitalIOCount - 1
                Dim digitalIO As RelayInterface = server.DigitalIOInterface(i)
                If digitalIO.GetChannelList(IOFunctions.Demand).Length > 0 Then
                    ' 表示
                    Me.tabSetting.Controls.Add(Me.DemandTabPage)
                    Exit Sub
                End If
            Next
        Next

        ' When no server channel uses Demand, central controllers also check their built-in I/O.
        ' This is skipped when built-in I/O is marked Invalid.
        Select Case Settings.SystemType
            Case SystemTypes.CentralControllerStandard, SystemTypes.CentralControllerBasic, SystemTypes.CentralControllerLite
                If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Invalid Then
                    Exit Sub
                End If
                For Each digitalIO As RelayInterface In Settings.ControllerBuildInSetting.IOInterface
                    If digitalIO.GetChannelList(IOFunctions.Demand).Length > 0 Then
                        ' 表示
                        Me.tabSetting.Controls.Add(Me.DemandTabPage)
                        Exit Sub
                    End If
                Next
            ' Other system types that reach this point end with the demand page removed.
            Case Else
        End Select
    End Sub
#End Region

#Region "サーバータブの表示"
    ''' <summary>
    ''' サーバー情報をシートに追加します.(サーバータブ表示用）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeServerVisible()
        ' Columns are hidden before the IP address, name and values are written, in that order, to
        ' the server sheet.
        Dim serverSheet As New Sheets.ServerSheets(shtServerSetting, Me.Settings)
        Call serverSheet.ChangeSettingHidden()
        Call serverSheet.SetIPAddress()
        Call serverSheet.SetName()
        Call serverSheet.SetValue()

        ' The I/O kit sheet follows the same order: channel columns are hidden, then the header
        ' and values are filled.
        Dim iokitSheet As New Sheets.IOKitSheets(Me.shtIOKitSetting, Me.Settings)
        Call iokitSheet.ChangeChannelHidden()
        Call iokitSheet.SetHeader()
        Call iokitSheet.SetValue()

        Dim interfaceSheets As New Sheets.AddressSheets(Me.shtInterfaceAddress, Me.Settings)
        ' In the interface address sheet, only which relay columns are hidden is updated,
        ' depending on secret mode.
        Call interfaceSheets.ChangeRelayHidden(Me.IsSecretMode)

        ' The server combobox is refreshed last, after the sheets reflect the current Settings.
        Call Me.SetServerCombobox()
    End Sub
#End Region

#Region "室内ユニット・外気ユニット・ゾーンのサーバー項目を変更する"
    ''' <summary>
    ''' 室内ユニット・外気ユニットのサーバー項目を変更します.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeServerItem()
        ' Server items on the outdoor sheet are always updated. Indoor sheet handling depends on
        ' the system type below.
        Dim outdoorSheet As New Sheets.OutdoorSheets(shtOutdoor, Settings)
        Call outdoorSheet.ChangeServerItems()

        Select Case Settings.SystemType
            Case SystemTypes.ZoneController
                ' For ZoneController the indoor sheet is built from the zone composite on the
                ' selected tree node, so a node must be selected. When its Tag is not a
                ' ZoneComposite, the indoor sheet is left unchanged.
                If TypeOf ZoneTreeView.SelectedNode.Tag Is ZoneComposite Then
                    Dim composite As ZoneComposite = DirectCast(ZoneTreeView.SelectedNode.Tag, ZoneComposite)

                    Dim indoorSheet As New Sheets.IndoorSheets(shtIndoor, Settings, composite)
                    Call indoorSheet.ChangeServerItem()
                End If
            Case Else
                ' Other system types always use the single zone setting held in Settings.
                Dim indoorSheet As New Sheets.IndoorSheets(shtIndoor, Settings, Settings.ZoneSetting)
                Call indoorSheet.ChangeServerItem()
        End Select
    End Sub
#End Region

#Region "設定BACnetタブの表示"

    ''' <summary>
    ''' インターフェース設定を変更します.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeInterfaceVisible()

        ' Relay columns in the address sheet depend on secret mode. The digital I/O and pulse
        ' sheets below depend only on the selected gateway number.
        Dim interfaceSheets As New Sheets.AddressSheets(shtInterfaceAddress, Settings)
        Call interfaceSheets.ChangeRelayHidden(Me.IsSecretMode)

        '2019/12/04 以下２つシートについて中継ユニットと同じくモード判定は不要（常に非表示）と言う事で処理を分ける
        Dim dioSheets As New Sheets.DigitalIOSheets(shtInterfaceSettingDio, Settings)
        ' The selected gateway number decides which interface columns the digital I/O and pulse
        ' sheets hide.
        Call dioSheets.ChangeInterfaceHidden(_selectedGatawayNo)
        Dim pulseSheets As New Sheets.PulseSheets(shtInterfaceSettingPulse, Settings)
        Call pulseSheets.ChangeInterfaceHidden(_selectedGatawayNo)

    End Sub

#End Region

#End Region

End Class
