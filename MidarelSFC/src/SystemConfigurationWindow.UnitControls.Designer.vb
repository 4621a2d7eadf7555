Partial Class SystemConfigurationWindow
    Inherits Midarel.SFC.BaseWindow

    Friend WithEvents tsbOutdoorNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ServerFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OperationLevelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbServer As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents OperationFilteringToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationOutdoorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorNewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorMultiCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationOutdoorNewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationOutdoorCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationOutdoorMultiCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationOutdoorDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorZoneAddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorZoneEditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationIndoorZoneDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents shtCustom As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents FileUploadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbUpload As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents ZoneTreeView As Midarel.SFC.UI.Forms.Control.ZoneTreeView
    Friend WithEvents shtIndoor As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents shtServerSetting As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents shtIOKitSetting As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ZoneTabPage As System.Windows.Forms.TabPage
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmbZoneName As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents OperationZoneNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameNewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameMultiCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationZoneNameDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator

End Class
