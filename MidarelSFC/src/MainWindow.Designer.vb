Partial Class MainWindow
    Inherits BaseWindow

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Dim formatter1 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim formatter2 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim messageManager1 As PSC.Framework.UI.Forms.Control.MessageManager = New PSC.Framework.UI.Forms.Control.MessageManager
        Dim sheetInputCollection1 As Midarel.SFC.Entity.SheetInputCollection
        Dim sheetSetting1 As Midarel.SFC.Entity.SheetSetting = New Midarel.SFC.Entity.SheetSetting
        sheetInputCollection1 = New Midarel.SFC.Entity.SheetInputCollection
        Dim sheetSizeCollection1 As Midarel.SFC.Entity.SheetSizeCollection = New Midarel.SFC.Entity.SheetSizeCollection
        Dim columnCompare1 As PSC.Framework.UI.Forms.Control.ColumnCompare = New PSC.Framework.UI.Forms.Control.ColumnCompare
        Me.CreateButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.TopMenuStrip = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileNewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileOpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FileUploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.FileDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.FileRecentUseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.FileExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OperationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateTSC0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateTSC1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateTSC1TypeCtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateCMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateSmartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateSmartProductGapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateSeemasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateSeemasProductGapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateWBCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateBACToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateBAC2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateBacIfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateBacLocalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateMultiRemoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTemplateToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolTemplateModelListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportTSC0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportTSC1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportTSC1TypeCtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportTSC1TypeCtUpdate1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportCMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportSmartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportSmartProductGapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportSeemasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportSeemasProductGapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportWBCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportBACToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportBAC2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportBacIfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportBacLocalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportMultiRemoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolHistoryDeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolHistoryDeleteSelectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolHistoryDeleteAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolAddressSearchStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolAddressSearchBACnetStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolAddressSearchBnifStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolUsbDownloadStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolFrequencyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzEuropeModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzAsiaModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzNormalModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzChinaModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzJapanModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency50HzTurkeyModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency60HzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency60HzNormalModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency60Hz220vModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency60HzKoreaModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency60HzJapanModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolFrequency60HzNorthAmericaModelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolPulseCheckStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolInitializationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolDataConvertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolLanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolLanguageEnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolLanguageJapaneseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TopToolStrip = New System.Windows.Forms.ToolStrip
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.UploadToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.CreateLabel = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.ChangeLabel = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.ChangeButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.HistoryGroupBox = New PSC.Framework.UI.Forms.Control.BasicGroupBox
        Me.HistorySheet = New Midarel.SFC.UI.Forms.Control.SettingSheet
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ToolTemplateWifiControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolImportWifiControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolAddressSearchWifiControlStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TopMenuStrip.SuspendLayout()
        Me.TopToolStrip.SuspendLayout()
        Me.HistoryGroupBox.SuspendLayout()
        CType(Me.HistorySheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CreateButton
        '
        Me.CreateButton.Location = New System.Drawing.Point(15, 9)
        Me.CreateButton.Name = "CreateButton"
        Me.CreateButton.Size = New System.Drawing.Size(85, 34)
        Me.CreateButton.TabIndex = 0
        Me.CreateButton.Text = "新規作成"
        Me.CreateButton.UseVisualStyleBackColor = True
        '
        'TopMenuStrip
        '
        Me.TopMenuStrip.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TopMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OperationToolStripMenuItem, Me.ToolToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.TopMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.TopMenuStrip.Name = "TopMenuStrip"
        Me.TopMenuStrip.Size = New System.Drawing.Size(632, 24)
        Me.TopMenuStrip.TabIndex = 0
        Me.TopMenuStrip.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileNewToolStripMenuItem, Me.FileOpenToolStripMenuItem, Me.ToolStripSeparator1, Me.FileUploadToolStripMenuItem, Me.ToolStripSeparator10, Me.FileDownloadToolStripMenuItem, Me.ToolStripSeparator2, Me.FileRecentUseToolStripMenuItem, Me.ToolStripSeparator6, Me.FileExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(36, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'FileNewToolStripMenuItem
        '
        Me.FileNewToolStripMenuItem.Image = My.Resources.Resources.New16
        Me.FileNewToolStripMenuItem.Name = "FileNewToolStripMenuItem"
        Me.FileNewToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.FileNewToolStripMenuItem.Text = "新規作成"
        '
        'FileOpenToolStripMenuItem
        '
        Me.FileOpenToolStripMenuItem.Image = My.Resources.Resources.Open16
        Me.FileOpenToolStripMenuItem.Name = "FileOpenToolStripMenuItem"
        Me.FileOpenToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.FileOpenToolStripMenuItem.Text = "開く"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(158, 6)
        '
        'FileUploadToolStripMenuItem
        '
        Me.FileUploadToolStripMenuItem.Image = My.Resources.Resources.UploadFile16
        Me.FileUploadToolStripMenuItem.Name = "FileUploadToolStripMenuItem"
        Me.FileUploadToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.FileUploadToolStripMenuItem.Text = "アップロード"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(158, 6)
        '
        'FileDownloadToolStripMenuItem
        '
        Me.FileDownloadToolStripMenuItem.Name = "FileDownloadToolStripMenuItem"
        Me.FileDownloadToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.FileDownloadToolStripMenuItem.Text = "download"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(158, 6)
        '
        'FileRecentUseToolStripMenuItem
        '
        Me.FileRecentUseToolStripMenuItem.Name = "FileRecentUseToolStripMenuItem"
        Me.FileRecentUseToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.FileRecentUseToolStripMenuItem.Text = "最近使ったファイル"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(158, 6)
        '
        'FileExitToolStripMenuItem
        '
        Me.FileExitToolStripMenuItem.Image = My.Resources.Resources._Exit
        Me.FileExitToolStripMenuItem.Name = "FileExitToolStripMenuItem"
        Me.FileExitToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.FileExitToolStripMenuItem.Text = "終了"
        '
        'OperationToolStripMenuItem
        '
        Me.OperationToolStripMenuItem.Enabled = False
        Me.OperationToolStripMenuItem.Name = "OperationToolStripMenuItem"
        Me.OperationToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.OperationToolStripMenuItem.Text = "&Operation"
        '
        'ToolToolStripMenuItem
        '
        Me.ToolToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolTemplateToolStripMenuItem, Me.ToolImportToolStripMenuItem, Me.ToolHistoryDeleteToolStripMenuItem, Me.ToolStripSeparator11, Me.ToolAddressSearchStripMenuItem, Me.ToolUsbDownloadStripMenuItem, Me.ToolStripSeparator3, Me.ToolFrequencyToolStripMenuItem, Me.ToolStripSeparator7, Me.ToolPulseCheckStripMenuItem, Me.ToolStripSeparator9, Me.ToolInitializationToolStripMenuItem, Me.ToolStripSeparator8, Me.ToolDataConvertToolStripMenuItem, Me.ToolLanguageToolStripMenuItem})
        Me.ToolToolStripMenuItem.Name = "ToolToolStripMenuItem"
        Me.ToolToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.ToolToolStripMenuItem.Text = "&Tool"
        '
        'ToolTemplateToolStripMenuItem
        '
        Me.ToolTemplateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolTemplateTSC0ToolStripMenuItem, Me.ToolTemplateTSC1ToolStripMenuItem, Me.ToolTemplateTSC1TypeCtToolStripMenuItem, Me.ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem, Me.ToolTemplateCMToolStripMenuItem, Me.ToolTemplateSmartToolStripMenuItem, Me.ToolTemplateSmartProductGapToolStripMenuItem, Me.ToolTemplateSeemasToolStripMenuItem, Me.ToolTemplateSeemasProductGapToolStripMenuItem, Me.ToolTemplateWBCToolStripMenuItem, Me.ToolTemplateBACToolStripMenuItem, Me.ToolTemplateBAC2ToolStripMenuItem, Me.ToolTemplateBacIfToolStripMenuItem, Me.ToolTemplateBacLocalToolStripMenuItem, Me.ToolTemplateMultiRemoteToolStripMenuItem, Me.ToolTemplateWifiControlToolStripMenuItem, Me.ToolTemplateToolStripSeparator1, Me.ToolTemplateModelListToolStripMenuItem})
        Me.ToolTemplateToolStripMenuItem.Name = "ToolTemplateToolStripMenuItem"
        Me.ToolTemplateToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolTemplateToolStripMenuItem.Text = "テンプレート出力"
        '
        'ToolTemplateTSC0ToolStripMenuItem
        '
        Me.ToolTemplateTSC0ToolStripMenuItem.Enabled = False
        Me.ToolTemplateTSC0ToolStripMenuItem.Name = "ToolTemplateTSC0ToolStripMenuItem"
        Me.ToolTemplateTSC0ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateTSC0ToolStripMenuItem.Text = "Touch Screen Controller ( 0 Series )"
        '
        'ToolTemplateTSC1ToolStripMenuItem
        '
        Me.ToolTemplateTSC1ToolStripMenuItem.Name = "ToolTemplateTSC1ToolStripMenuItem"
        Me.ToolTemplateTSC1ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateTSC1ToolStripMenuItem.Text = "Touch Screen Controller ( 1 Series )"
        '
        'ToolTemplateTSC1TypeCtToolStripMenuItem
        '
        Me.ToolTemplateTSC1TypeCtToolStripMenuItem.Name = "ToolTemplateTSC1TypeCtToolStripMenuItem"
        Me.ToolTemplateTSC1TypeCtToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateTSC1TypeCtToolStripMenuItem.Text = "Touch Screen Controller new"
        '
        'ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem
        '
        Me.ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem.Name = "ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem"
        Me.ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem.Text = "Touch Screen Controller Update 1"
        '
        'ToolTemplateCMToolStripMenuItem
        '
        Me.ToolTemplateCMToolStripMenuItem.Name = "ToolTemplateCMToolStripMenuItem"
        Me.ToolTemplateCMToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateCMToolStripMenuItem.Text = "Compliant Manager"
        '
        'ToolTemplateSmartToolStripMenuItem
        '
        Me.ToolTemplateSmartToolStripMenuItem.Name = "ToolTemplateSmartToolStripMenuItem"
        Me.ToolTemplateSmartToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateSmartToolStripMenuItem.Text = "Smart Manager"
        '
        'ToolTemplateSmartProductGapToolStripMenuItem
        '
        Me.ToolTemplateSmartProductGapToolStripMenuItem.Name = "ToolTemplateSmartProductGapToolStripMenuItem"
        Me.ToolTemplateSmartProductGapToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateSmartProductGapToolStripMenuItem.Text = "smart ProductGap"
        '
        'ToolTemplateSeemasToolStripMenuItem
        '
        Me.ToolTemplateSeemasToolStripMenuItem.Name = "ToolTemplateSeemasToolStripMenuItem"
        Me.ToolTemplateSeemasToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateSeemasToolStripMenuItem.Text = "Seemas"
        '
        'ToolTemplateSeemasProductGapToolStripMenuItem
        '
        Me.ToolTemplateSeemasProductGapToolStripMenuItem.Name = "ToolTemplateSeemasProductGapToolStripMenuItem"
        Me.ToolTemplateSeemasProductGapToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateSeemasProductGapToolStripMenuItem.Text = "Seemas ProductGap"
        '
        'ToolTemplateWBCToolStripMenuItem
        '
        Me.ToolTemplateWBCToolStripMenuItem.Enabled = False
        Me.ToolTemplateWBCToolStripMenuItem.Name = "ToolTemplateWBCToolStripMenuItem"
        Me.ToolTemplateWBCToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateWBCToolStripMenuItem.Text = "Web Based Controller"
        '
        'ToolTemplateBACToolStripMenuItem
        '
        Me.ToolTemplateBACToolStripMenuItem.Name = "ToolTemplateBACToolStripMenuItem"
        Me.ToolTemplateBACToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateBACToolStripMenuItem.Text = "BACnet"
        '
        'ToolTemplateBAC2ToolStripMenuItem
        '
        Me.ToolTemplateBAC2ToolStripMenuItem.Name = "ToolTemplateBAC2ToolStripMenuItem"
        Me.ToolTemplateBAC2ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateBAC2ToolStripMenuItem.Text = "bacnet2"
        '
        'ToolTemplateBacIfToolStripMenuItem
        '
        Me.ToolTemplateBacIfToolStripMenuItem.Name = "ToolTemplateBacIfToolStripMenuItem"
        Me.ToolTemplateBacIfToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateBacIfToolStripMenuItem.Text = "bacnet if"
        '
        'ToolTemplateBacLocalToolStripMenuItem
        '
        Me.ToolTemplateBacLocalToolStripMenuItem.Name = "ToolTemplateBacLocalToolStripMenuItem"
        Me.ToolTemplateBacLocalToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateBacLocalToolStripMenuItem.Text = "bac local"
        '
        'ToolTemplateMultiRemoteToolStripMenuItem
        '
        Me.ToolTemplateMultiRemoteToolStripMenuItem.Name = "ToolTemplateMultiRemoteToolStripMenuItem"
        Me.ToolTemplateMultiRemoteToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateMultiRemoteToolStripMenuItem.Text = "multi remote"
        '
        'ToolTemplateToolStripSeparator1
        '
        Me.ToolTemplateToolStripSeparator1.Name = "ToolTemplateToolStripSeparator1"
        Me.ToolTemplateToolStripSeparator1.Size = New System.Drawing.Size(269, 6)
        '
        'ToolTemplateModelListToolStripMenuItem
        '
        Me.ToolTemplateModelListToolStripMenuItem.Name = "ToolTemplateModelListToolStripMenuItem"
        Me.ToolTemplateModelListToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateModelListToolStripMenuItem.Text = "model list"
        '
        'ToolImportToolStripMenuItem
        '
        Me.ToolImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolImportTSC0ToolStripMenuItem, Me.ToolImportTSC1ToolStripMenuItem, Me.ToolImportTSC1TypeCtToolStripMenuItem, Me.ToolImportTSC1TypeCtUpdate1ToolStripMenuItem, Me.ToolImportCMToolStripMenuItem, Me.ToolImportSmartToolStripMenuItem, Me.ToolImportSmartProductGapToolStripMenuItem, Me.ToolImportSeemasToolStripMenuItem, Me.ToolImportSeemasProductGapToolStripMenuItem, Me.ToolImportWBCToolStripMenuItem, Me.ToolImportBACToolStripMenuItem, Me.ToolImportBAC2ToolStripMenuItem, Me.ToolImportBacIfToolStripMenuItem, Me.ToolImportBacLocalToolStripMenuItem, Me.ToolImportMultiRemoteToolStripMenuItem, Me.ToolImportWifiControlToolStripMenuItem})
        Me.ToolImportToolStripMenuItem.Name = "ToolImportToolStripMenuItem"
        Me.ToolImportToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolImportToolStripMenuItem.Text = "インポート"
        '
        'ToolImportTSC0ToolStripMenuItem
        '
        Me.ToolImportTSC0ToolStripMenuItem.Enabled = False
        Me.ToolImportTSC0ToolStripMenuItem.Name = "ToolImportTSC0ToolStripMenuItem"
        Me.ToolImportTSC0ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportTSC0ToolStripMenuItem.Text = "Touch Screen Controller ( 0 Series )"
        '
        'ToolImportTSC1ToolStripMenuItem
        '
        Me.ToolImportTSC1ToolStripMenuItem.Name = "ToolImportTSC1ToolStripMenuItem"
        Me.ToolImportTSC1ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportTSC1ToolStripMenuItem.Text = "Touch Screen Controller ( 1 Series )"
        '
        'ToolImportTSC1TypeCtToolStripMenuItem
        '
        Me.ToolImportTSC1TypeCtToolStripMenuItem.Name = "ToolImportTSC1TypeCtToolStripMenuItem"
        Me.ToolImportTSC1TypeCtToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportTSC1TypeCtToolStripMenuItem.Text = "Touch Screen Controller new"
        '
        'ToolImportTSC1TypeCtUpdate1ToolStripMenuItem
        '
        Me.ToolImportTSC1TypeCtUpdate1ToolStripMenuItem.Name = "ToolImportTSC1TypeCtUpdate1ToolStripMenuItem"
        Me.ToolImportTSC1TypeCtUpdate1ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportTSC1TypeCtUpdate1ToolStripMenuItem.Text = "Touch Screen Controller Update 1"
        '
        'ToolImportCMToolStripMenuItem
        '
        Me.ToolImportCMToolStripMenuItem.Name = "ToolImportCMToolStripMenuItem"
        Me.ToolImportCMToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportCMToolStripMenuItem.Text = "Compliant Manager"
        '
        'ToolImportSmartToolStripMenuItem
        '
        Me.ToolImportSmartToolStripMenuItem.Name = "ToolImportSmartToolStripMenuItem"
        Me.ToolImportSmartToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportSmartToolStripMenuItem.Text = "Smart Manager"
        '
        'ToolImportSmartProductGapToolStripMenuItem
        '
        Me.ToolImportSmartProductGapToolStripMenuItem.Name = "ToolImportSmartProductGapToolStripMenuItem"
        Me.ToolImportSmartProductGapToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportSmartProductGapToolStripMenuItem.Text = "smart ProductGap"
        '
        'ToolImportSeemasToolStripMenuItem
        '
        Me.ToolImportSeemasToolStripMenuItem.Name = "ToolImportSeemasToolStripMenuItem"
        Me.ToolImportSeemasToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportSeemasToolStripMenuItem.Text = "Seemas"
        '
        'ToolImportSeemasProductGapToolStripMenuItem
        '
        Me.ToolImportSeemasProductGapToolStripMenuItem.Name = "ToolImportSeemasProductGapToolStripMenuItem"
        Me.ToolImportSeemasProductGapToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportSeemasProductGapToolStripMenuItem.Text = "Seemas ProductGap"
        '
        'ToolImportWBCToolStripMenuItem
        '
        Me.ToolImportWBCToolStripMenuItem.Enabled = False
        Me.ToolImportWBCToolStripMenuItem.Name = "ToolImportWBCToolStripMenuItem"
        Me.ToolImportWBCToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportWBCToolStripMenuItem.Text = "Web Based Controller"
        '
        'ToolImportBACToolStripMenuItem
        '
        Me.ToolImportBACToolStripMenuItem.Name = "ToolImportBACToolStripMenuItem"
        Me.ToolImportBACToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportBACToolStripMenuItem.Text = "BACnet"
        '
        'ToolImportBAC2ToolStripMenuItem
        '
        Me.ToolImportBAC2ToolStripMenuItem.Name = "ToolImportBAC2ToolStripMenuItem"
        Me.ToolImportBAC2ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportBAC2ToolStripMenuItem.Text = "bacnet2"
        '
        'ToolImportBacIfToolStripMenuItem
        '
        Me.ToolImportBacIfToolStripMenuItem.Name = "ToolImportBacIfToolStripMenuItem"
        Me.ToolImportBacIfToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportBacIfToolStripMenuItem.Text = "bacnet if"
        '
        'ToolImportBacLocalToolStripMenuItem
        '
        Me.ToolImportBacLocalToolStripMenuItem.Name = "ToolImportBacLocalToolStripMenuItem"
        Me.ToolImportBacLocalToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportBacLocalToolStripMenuItem.Text = "bac local"
        '
        'ToolImportMultiRemoteToolStripMenuItem
        '
        Me.ToolImportMultiRemoteToolStripMenuItem.Name = "ToolImportMultiRemoteToolStripMenuItem"
        Me.ToolImportMultiRemoteToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportMultiRemoteToolStripMenuItem.Text = "multi remote"
        '
        'ToolHistoryDeleteToolStripMenuItem
        '
        Me.ToolHistoryDeleteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolHistoryDeleteSelectToolStripMenuItem, Me.ToolHistoryDeleteAllToolStripMenuItem})
        Me.ToolHistoryDeleteToolStripMenuItem.Name = "ToolHistoryDeleteToolStripMenuItem"
        Me.ToolHistoryDeleteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolHistoryDeleteToolStripMenuItem.Text = "履歴削除"
        '
        'ToolHistoryDeleteSelectToolStripMenuItem
        '
        Me.ToolHistoryDeleteSelectToolStripMenuItem.Name = "ToolHistoryDeleteSelectToolStripMenuItem"
        Me.ToolHistoryDeleteSelectToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.ToolHistoryDeleteSelectToolStripMenuItem.Text = "選択している履歴を削除"
        '
        'ToolHistoryDeleteAllToolStripMenuItem
        '
        Me.ToolHistoryDeleteAllToolStripMenuItem.Name = "ToolHistoryDeleteAllToolStripMenuItem"
        Me.ToolHistoryDeleteAllToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.ToolHistoryDeleteAllToolStripMenuItem.Text = "すべて削除"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(151, 6)
        '
        'ToolAddressSearchStripMenuItem
        '
        Me.ToolAddressSearchStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolAddressSearchBACnetStripMenuItem, Me.ToolAddressSearchWifiControlStripMenuItem})
        Me.ToolAddressSearchStripMenuItem.Name = "ToolAddressSearchStripMenuItem"
        Me.ToolAddressSearchStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolAddressSearchStripMenuItem.Text = "address search"
        '
        'ToolAddressSearchBACnetStripMenuItem
        '
        Me.ToolAddressSearchBACnetStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolAddressSearchBnifStripMenuItem})
        Me.ToolAddressSearchBACnetStripMenuItem.Name = "ToolAddressSearchBACnetStripMenuItem"
        Me.ToolAddressSearchBACnetStripMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.ToolAddressSearchBACnetStripMenuItem.Text = "bacnet"
        '
        'ToolAddressSearchBnifStripMenuItem
        '
        Me.ToolAddressSearchBnifStripMenuItem.Name = "ToolAddressSearchBnifStripMenuItem"
        Me.ToolAddressSearchBnifStripMenuItem.Size = New System.Drawing.Size(94, 22)
        Me.ToolAddressSearchBnifStripMenuItem.Text = "bnif"
        '
        'ToolUsbDownloadStripMenuItem
        '
        Me.ToolUsbDownloadStripMenuItem.Name = "ToolUsbDownloadStripMenuItem"
        Me.ToolUsbDownloadStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolUsbDownloadStripMenuItem.Text = "usb download"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(151, 6)
        '
        'ToolFrequencyToolStripMenuItem
        '
        Me.ToolFrequencyToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolFrequency50HzToolStripMenuItem, Me.ToolFrequency60HzToolStripMenuItem})
        Me.ToolFrequencyToolStripMenuItem.Name = "ToolFrequencyToolStripMenuItem"
        Me.ToolFrequencyToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolFrequencyToolStripMenuItem.Text = "周波数設定"
        '
        'ToolFrequency50HzToolStripMenuItem
        '
        Me.ToolFrequency50HzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolFrequency50HzEuropeModelToolStripMenuItem, Me.ToolFrequency50HzAsiaModelToolStripMenuItem, Me.ToolFrequency50HzNormalModelToolStripMenuItem, Me.ToolFrequency50HzChinaModelToolStripMenuItem, Me.ToolFrequency50HzJapanModelToolStripMenuItem, Me.ToolFrequency50HzTurkeyModelToolStripMenuItem})
        Me.ToolFrequency50HzToolStripMenuItem.Name = "ToolFrequency50HzToolStripMenuItem"
        Me.ToolFrequency50HzToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.ToolFrequency50HzToolStripMenuItem.Text = "50Hz"
        '
        'ToolFrequency50HzEuropeModelToolStripMenuItem
        '
        Me.ToolFrequency50HzEuropeModelToolStripMenuItem.Checked = True
        Me.ToolFrequency50HzEuropeModelToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolFrequency50HzEuropeModelToolStripMenuItem.Name = "ToolFrequency50HzEuropeModelToolStripMenuItem"
        Me.ToolFrequency50HzEuropeModelToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ToolFrequency50HzEuropeModelToolStripMenuItem.Text = "&Europe Model"
        '
        'ToolFrequency50HzAsiaModelToolStripMenuItem
        '
        Me.ToolFrequency50HzAsiaModelToolStripMenuItem.Name = "ToolFrequency50HzAsiaModelToolStripMenuItem"
        Me.ToolFrequency50HzAsiaModelToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ToolFrequency50HzAsiaModelToolStripMenuItem.Text = "&Asia Model"
        '
        'ToolFrequency50HzNormalModelToolStripMenuItem
        '
        Me.ToolFrequency50HzNormalModelToolStripMenuItem.Name = "ToolFrequency50HzNormalModelToolStripMenuItem"
        Me.ToolFrequency50HzNormalModelToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ToolFrequency50HzNormalModelToolStripMenuItem.Text = "&Normal Model"
        '
        'ToolFrequency50HzChinaModelToolStripMenuItem
        '
        Me.ToolFrequency50HzChinaModelToolStripMenuItem.Name = "ToolFrequency50HzChinaModelToolStripMenuItem"
        Me.ToolFrequency50HzChinaModelToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ToolFrequency50HzChinaModelToolStripMenuItem.Text = "&China Model"
        '
        'ToolFrequency50HzJapanModelToolStripMenuItem
        '
        Me.ToolFrequency50HzJapanModelToolStripMenuItem.Name = "ToolFrequency50HzJapanModelToolStripMenuItem"
        Me.ToolFrequency50HzJapanModelToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ToolFrequency50HzJapanModelToolStripMenuItem.Text = "&Japan Model"
        '
        'ToolFrequency50HzTurkeyModelToolStripMenuItem
        '
        Me.ToolFrequency50HzTurkeyModelToolStripMenuItem.Name = "ToolFrequency50HzTurkeyModelToolStripMenuItem"
        Me.ToolFrequency50HzTurkeyModelToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ToolFrequency50HzTurkeyModelToolStripMenuItem.Text = "Turkey Model"
        '
        'ToolFrequency60HzToolStripMenuItem
        '
        Me.ToolFrequency60HzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolFrequency60HzNormalModelToolStripMenuItem, Me.ToolFrequency60Hz220vModelToolStripMenuItem, Me.ToolFrequency60HzKoreaModelToolStripMenuItem, Me.ToolFrequency60HzJapanModelToolStripMenuItem, Me.ToolFrequency60HzNorthAmericaModelToolStripMenuItem})
        Me.ToolFrequency60HzToolStripMenuItem.Name = "ToolFrequency60HzToolStripMenuItem"
        Me.ToolFrequency60HzToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.ToolFrequency60HzToolStripMenuItem.Text = "60Hz"
        '
        'ToolFrequency60HzNormalModelToolStripMenuItem
        '
        Me.ToolFrequency60HzNormalModelToolStripMenuItem.Name = "ToolFrequency60HzNormalModelToolStripMenuItem"
        Me.ToolFrequency60HzNormalModelToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ToolFrequency60HzNormalModelToolStripMenuItem.Text = "&Normal Model"
        '
        'ToolFrequency60Hz220vModelToolStripMenuItem
        '
        Me.ToolFrequency60Hz220vModelToolStripMenuItem.Name = "ToolFrequency60Hz220vModelToolStripMenuItem"
        Me.ToolFrequency60Hz220vModelToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ToolFrequency60Hz220vModelToolStripMenuItem.Text = "&220V Model"
        '
        'ToolFrequency60HzKoreaModelToolStripMenuItem
        '
        Me.ToolFrequency60HzKoreaModelToolStripMenuItem.Name = "ToolFrequency60HzKoreaModelToolStripMenuItem"
        Me.ToolFrequency60HzKoreaModelToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ToolFrequency60HzKoreaModelToolStripMenuItem.Text = "&Koria Model"
        '
        'ToolFrequency60HzJapanModelToolStripMenuItem
        '
        Me.ToolFrequency60HzJapanModelToolStripMenuItem.Name = "ToolFrequency60HzJapanModelToolStripMenuItem"
        Me.ToolFrequency60HzJapanModelToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ToolFrequency60HzJapanModelToolStripMenuItem.Text = "&Japan Model"
        '
        'ToolFrequency60HzNorthAmericaModelToolStripMenuItem
        '
        Me.ToolFrequency60HzNorthAmericaModelToolStripMenuItem.Name = "ToolFrequency60HzNorthAmericaModelToolStripMenuItem"
        Me.ToolFrequency60HzNorthAmericaModelToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ToolFrequency60HzNorthAmericaModelToolStripMenuItem.Text = "&North America Model"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(151, 6)
        '
        'ToolPulseCheckStripMenuItem
        '
        Me.ToolPulseCheckStripMenuItem.Name = "ToolPulseCheckStripMenuItem"
        Me.ToolPulseCheckStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolPulseCheckStripMenuItem.Text = "pulse check"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(151, 6)
        '
        'ToolInitializationToolStripMenuItem
        '
        Me.ToolInitializationToolStripMenuItem.Name = "ToolInitializationToolStripMenuItem"
        Me.ToolInitializationToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolInitializationToolStripMenuItem.Text = "初期化ツール"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(151, 6)
        Me.ToolStripSeparator8.Visible = False
        '
        'ToolDataConvertToolStripMenuItem
        '
        Me.ToolDataConvertToolStripMenuItem.Name = "ToolDataConvertToolStripMenuItem"
        Me.ToolDataConvertToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolDataConvertToolStripMenuItem.Text = "data convert"
        '
        'ToolLanguageToolStripMenuItem
        '
        Me.ToolLanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolLanguageEnglishToolStripMenuItem, Me.ToolLanguageJapaneseToolStripMenuItem})
        Me.ToolLanguageToolStripMenuItem.Name = "ToolLanguageToolStripMenuItem"
        Me.ToolLanguageToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ToolLanguageToolStripMenuItem.Text = "Language"
        Me.ToolLanguageToolStripMenuItem.Visible = False
        '
        'ToolLanguageEnglishToolStripMenuItem
        '
        Me.ToolLanguageEnglishToolStripMenuItem.Name = "ToolLanguageEnglishToolStripMenuItem"
        Me.ToolLanguageEnglishToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.ToolLanguageEnglishToolStripMenuItem.Tag = "en"
        Me.ToolLanguageEnglishToolStripMenuItem.Text = "English"
        '
        'ToolLanguageJapaneseToolStripMenuItem
        '
        Me.ToolLanguageJapaneseToolStripMenuItem.Name = "ToolLanguageJapaneseToolStripMenuItem"
        Me.ToolLanguageJapaneseToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.ToolLanguageJapaneseToolStripMenuItem.Tag = "ja"
        Me.ToolLanguageJapaneseToolStripMenuItem.Text = "Japanese"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpVersionToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpVersionToolStripMenuItem
        '
        Me.HelpVersionToolStripMenuItem.Name = "HelpVersionToolStripMenuItem"
        Me.HelpVersionToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.HelpVersionToolStripMenuItem.Text = "バージョン情報..."
        '
        'TopToolStrip
        '
        Me.TopToolStrip.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TopToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.ToolStripSeparator4, Me.UploadToolStripButton, Me.ToolStripSeparator5, Me.ExitToolStripButton})
        Me.TopToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.TopToolStrip.Name = "TopToolStrip"
        Me.TopToolStrip.Size = New System.Drawing.Size(632, 25)
        Me.TopToolStrip.TabIndex = 1
        Me.TopToolStrip.Text = "ToolStrip1"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.Image = My.Resources.Resources.New16
        Me.NewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripButton.Name = "NewToolStripButton"
        Me.NewToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NewToolStripButton.Text = "新規作成"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = My.Resources.Resources.Open16
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenToolStripButton.Text = "ファイル選択"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'UploadToolStripButton
        '
        Me.UploadToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UploadToolStripButton.Image = My.Resources.Resources.UploadFile16
        Me.UploadToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UploadToolStripButton.Name = "UploadToolStripButton"
        Me.UploadToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.UploadToolStripButton.Text = "アップロード"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ExitToolStripButton
        '
        Me.ExitToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExitToolStripButton.Image = My.Resources.Resources._Exit
        Me.ExitToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExitToolStripButton.Name = "ExitToolStripButton"
        Me.ExitToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ExitToolStripButton.Text = "終了"
        '
        'CreateLabel
        '
        Me.CreateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        formatter1.FormatPattern = ""
        Me.CreateLabel.CustomFormatter = formatter1
        Me.CreateLabel.Location = New System.Drawing.Point(106, 9)
        Me.CreateLabel.Name = "CreateLabel"
        Me.CreateLabel.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.CreateLabel.Size = New System.Drawing.Size(511, 34)
        Me.CreateLabel.TabIndex = 1
        Me.CreateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CreateLabel.Value = ""
        '
        'ChangeLabel
        '
        Me.ChangeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChangeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        formatter2.FormatPattern = ""
        Me.ChangeLabel.CustomFormatter = formatter2
        Me.ChangeLabel.Location = New System.Drawing.Point(106, 49)
        Me.ChangeLabel.Name = "ChangeLabel"
        Me.ChangeLabel.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.ChangeLabel.Size = New System.Drawing.Size(511, 34)
        Me.ChangeLabel.TabIndex = 3
        Me.ChangeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ChangeLabel.Value = ""
        '
        'ChangeButton
        '
        Me.ChangeButton.Location = New System.Drawing.Point(15, 49)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.Size = New System.Drawing.Size(85, 34)
        Me.ChangeButton.TabIndex = 2
        Me.ChangeButton.Text = "ファイル選択"
        Me.ChangeButton.UseVisualStyleBackColor = True
        '
        'HistoryGroupBox
        '
        Me.HistoryGroupBox.Controls.Add(Me.HistorySheet)
        Me.HistoryGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HistoryGroupBox.Location = New System.Drawing.Point(6, 6)
        Me.HistoryGroupBox.Name = "HistoryGroupBox"
        Me.HistoryGroupBox.Padding = New System.Windows.Forms.Padding(9)
        Me.HistoryGroupBox.Size = New System.Drawing.Size(620, 280)
        Me.HistoryGroupBox.TabIndex = 0
        Me.HistoryGroupBox.TabStop = False
        Me.HistoryGroupBox.Text = "履歴一覧"
        '
        'HistorySheet
        '
        Me.HistorySheet.AllowDragDropRange = False
        Me.HistorySheet.AllowDropDown = False
        Me.HistorySheet.Data = CType(resources.GetObject("HistorySheet.Data"), GrapeCity.Win.ElTabelleSheet.SheetData)
        Me.HistorySheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HistorySheet.ExclusionString = "\/:;*?""'&<>|,#"
        Me.HistorySheet.IsRunning = False
        Me.HistorySheet.Location = New System.Drawing.Point(9, 21)
        messageManager1.Resource = Nothing
        Me.HistorySheet.MessageManager = messageManager1
        Me.HistorySheet.Name = "HistorySheet"
        Me.HistorySheet.Reentrant = True
        sheetInputCollection1.Capacity = 0
        sheetSetting1.SheetInputCollection = sheetInputCollection1
        sheetSizeCollection1.Capacity = 0
        sheetSetting1.SheetSizeCollection = sheetSizeCollection1
        Me.HistorySheet.SheetSetting = sheetSetting1
        Me.HistorySheet.Size = New System.Drawing.Size(602, 250)
        Me.HistorySheet.SortEnabled = True
        Me.HistorySheet.SortKey = CType(-1, Short)
        Me.HistorySheet.SortKeyCompare = columnCompare1
        Me.HistorySheet.SortKeyOrder = CType(GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending, GrapeCity.Win.ElTabelleSheet.SortOrder)
        Me.HistorySheet.SystemType = Midarel.SystemTypes.SFCDefault
        Me.HistorySheet.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CreateLabel)
        Me.Panel1.Controls.Add(Me.ChangeLabel)
        Me.Panel1.Controls.Add(Me.ChangeButton)
        Me.Panel1.Controls.Add(Me.CreateButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 49)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(632, 90)
        Me.Panel1.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.HistoryGroupBox)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 139)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(6)
        Me.Panel2.Size = New System.Drawing.Size(632, 292)
        Me.Panel2.TabIndex = 3
        '
        'ToolTemplateWifiControlToolStripMenuItem
        '
        Me.ToolTemplateWifiControlToolStripMenuItem.Name = "ToolTemplateWifiControlToolStripMenuItem"
        Me.ToolTemplateWifiControlToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolTemplateWifiControlToolStripMenuItem.Text = "wifi con if"
        '
        'ToolImportWifiControlToolStripMenuItem
        '
        Me.ToolImportWifiControlToolStripMenuItem.Name = "ToolImportWifiControlToolStripMenuItem"
        Me.ToolImportWifiControlToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.ToolImportWifiControlToolStripMenuItem.Text = "Wifi con if"
        '
        'ToolAddressSearchWifiControlStripMenuItem
        '
        Me.ToolAddressSearchWifiControlStripMenuItem.Name = "ToolAddressSearchWifiControlStripMenuItem"
        Me.ToolAddressSearchWifiControlStripMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.ToolAddressSearchWifiControlStripMenuItem.Text = "wifi con if"
        '
        'MainWindow
        '
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TopToolStrip)
        Me.Controls.Add(Me.TopMenuStrip)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "MainWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Main Menu"
        Me.Controls.SetChildIndex(Me.TopMenuStrip, 0)
        Me.Controls.SetChildIndex(Me.TopToolStrip, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        Me.TopMenuStrip.ResumeLayout(False)
        Me.TopMenuStrip.PerformLayout()
        Me.TopToolStrip.ResumeLayout(False)
        Me.TopToolStrip.PerformLayout()
        Me.HistoryGroupBox.ResumeLayout(False)
        CType(Me.HistorySheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
