Partial Class SystemConfigurationWindow
    Inherits Midarel.SFC.BaseWindow

#Region " ウィジェット "

    Friend WithEvents OperationIndoorClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents OperationZoneNameSetTenantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoneNameSetTenantToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OperationTreeDisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeDisplayToolStripButton As System.Windows.Forms.ToolStripButton

    Friend WithEvents ControlIndoorTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlCommunicationTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlIndoorTabControl As PSC.Framework.UI.Forms.Control.BasicTabControl
    Friend WithEvents ControlDemandTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlFireAlarmTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlPowerOutageTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlPrivatePowerGenerationTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlSecurityTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlGeneralTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlDemandSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlDemandTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlReleaseActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ControlSetupActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ControlLevelComboBox As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents ControlLevelLabel As System.Windows.Forms.Label
    Friend WithEvents ControlFireAlarmSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlFireAlarmTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlPowerOutageTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlSecurityTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlPrivatePowerGenerationTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlExternalDeviceTopPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlPowerOutageSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlSecuritySheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlPrivatePowerGenerationSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlGeneralSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlCommunicationTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ControlLinkTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlObjectTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlPriorityTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlPartnerTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlLinkSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlLinkRightPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlLinkDeleteButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ControlLinkAddButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ControlModeTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ControlModeSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlObjectSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlPrioritySheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlPartnerSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlPartnerRightPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlPartnerDeleteButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ControlPartnerAddButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ToolBACnetSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemModelLabel As System.Windows.Forms.Label
    Friend WithEvents ControlForeignDeviceTabPage As System.Windows.Forms.TabPage

#End Region

End Class
