Partial Class SystemConfigurationWindow
    Inherits Midarel.SFC.BaseWindow

    Friend WithEvents tsbZoneNameNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoneNameCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoneNameMultiCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoneNameDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents shtZoneNameSetting As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents OperationToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OperationMailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DemandTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DemandOutdoorHeadLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents DemandOutdoorComboBox As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents DemandIndoorComboBox As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents DemandIndoorSetupActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DemandIndoorReleaseActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DemandOutdoorUnitLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents DemandIndoorSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents InterfaceSettingSplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents BuiltInIoChannelSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.Panel
    Friend WithEvents DemandIndoorTopPanel As System.Windows.Forms.Panel
    Friend WithEvents DemandTabControl As System.Windows.Forms.TabControl
    Friend WithEvents DemandIndoorTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DemandOutdoorTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DemandOutdoorTopPanel As System.Windows.Forms.Panel
    Friend WithEvents DemandOutdoorReleaseActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DemandOutdoorSetupActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DemandIndoorModeLabel As System.Windows.Forms.Label
    Friend WithEvents DemandOutdoorSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ToolCentralAddressToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameInsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameNumberingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationOutdoorInsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorInsertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbZoneNameInsert As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoneNameNumbering As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbIndoorInsert As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOutdoorInsert As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZoneNameUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZoneNameDownToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents IndoorUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents IndoorDownToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents IndoorClearToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OperationZoneNameUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
