<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TenantSettingDialog
    Inherits Midarel.SFC.BaseWindow

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim CustomFormatter8 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter9 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter10 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter11 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim TreeNode1_8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ノード0")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TenantSettingDialog))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileSaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.FileExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TreeAppendToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TreeEditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.TreeDeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OperationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbSave = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbAppend = New System.Windows.Forms.ToolStripButton
        Me.tsbEdit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbExit = New System.Windows.Forms.ToolStripButton
        Me.cmbSubTotalLevel = New PSC.Framework.UI.Forms.Control.BasicComboBox
        Me.lblDemandList = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.lblSubTotalLevel = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.cmbDemandList = New PSC.Framework.UI.Forms.Control.BasicComboBox
        Me.lblSelectableList = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.lblTallyClassification = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.cmbTallyClassification = New PSC.Framework.UI.Forms.Control.BasicComboBox
        Me.ZoneTreeView = New Midarel.SFC.UI.Forms.Control.ZoneTreeView
        Me.NodeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlZone = New PSC.Framework.UI.Forms.Control.BasicPanel
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlZone.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.TreeToolStripMenuItem, Me.OperationToolStripMenuItem, Me.ToolToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(398, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileSaveToolStripMenuItem, Me.ToolStripSeparator5, Me.FileExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(36, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'FileSaveToolStripMenuItem
        '
        Me.FileSaveToolStripMenuItem.Name = "FileSaveToolStripMenuItem"
        Me.FileSaveToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.FileSaveToolStripMenuItem.Text = "保存"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(97, 6)
        '
        'FileExitToolStripMenuItem
        '
        Me.FileExitToolStripMenuItem.Name = "FileExitToolStripMenuItem"
        Me.FileExitToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.FileExitToolStripMenuItem.Text = "閉じる"
        '
        'TreeToolStripMenuItem
        '
        Me.TreeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TreeAppendToolStripMenuItem, Me.TreeEditToolStripMenuItem, Me.ToolStripSeparator1, Me.TreeDeleteToolStripMenuItem})
        Me.TreeToolStripMenuItem.Name = "TreeToolStripMenuItem"
        Me.TreeToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.TreeToolStripMenuItem.Text = "&Tree"
        '
        'TreeAppendToolStripMenuItem
        '
        Me.TreeAppendToolStripMenuItem.Name = "TreeAppendToolStripMenuItem"
        Me.TreeAppendToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.TreeAppendToolStripMenuItem.Text = "新規追加"
        '
        'TreeEditToolStripMenuItem
        '
        Me.TreeEditToolStripMenuItem.Name = "TreeEditToolStripMenuItem"
        Me.TreeEditToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.TreeEditToolStripMenuItem.Text = "編集"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(115, 6)
        '
        'TreeDeleteToolStripMenuItem
        '
        Me.TreeDeleteToolStripMenuItem.Name = "TreeDeleteToolStripMenuItem"
        Me.TreeDeleteToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.TreeDeleteToolStripMenuItem.Text = "削除"
        '
        'OperationToolStripMenuItem
        '
        Me.OperationToolStripMenuItem.Enabled = False
        Me.OperationToolStripMenuItem.Name = "OperationToolStripMenuItem"
        Me.OperationToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.OperationToolStripMenuItem.Text = "&Operation"
        '
        'ToolToolStripMenuItem
        '
        Me.ToolToolStripMenuItem.Enabled = False
        Me.ToolToolStripMenuItem.Name = "ToolToolStripMenuItem"
        Me.ToolToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.ToolToolStripMenuItem.Text = "&Tool"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpVersionToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpVersionToolStripMenuItem
        '
        Me.HelpVersionToolStripMenuItem.Name = "HelpVersionToolStripMenuItem"
        Me.HelpVersionToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.HelpVersionToolStripMenuItem.Text = "バージョン情報"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave, Me.ToolStripSeparator2, Me.tsbAppend, Me.tsbEdit, Me.ToolStripSeparator3, Me.tsbDelete, Me.ToolStripSeparator4, Me.tsbExit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(398, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = My.Resources.Resources.Save16
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(23, 22)
        Me.tsbSave.Text = "保存"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAppend
        '
        Me.tsbAppend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAppend.Image = My.Resources.Resources.New16
        Me.tsbAppend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAppend.Name = "tsbAppend"
        Me.tsbAppend.Size = New System.Drawing.Size(23, 22)
        Me.tsbAppend.Text = "新規追加"
        '
        'tsbEdit
        '
        Me.tsbEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEdit.Enabled = False
        Me.tsbEdit.Image = My.Resources.Resources.Edit16
        Me.tsbEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEdit.Name = "tsbEdit"
        Me.tsbEdit.Size = New System.Drawing.Size(23, 22)
        Me.tsbEdit.Text = "編集"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbDelete
        '
        Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDelete.Enabled = False
        Me.tsbDelete.Image = My.Resources.Resources.Delete16
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(23, 22)
        Me.tsbDelete.Text = "削除"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbExit
        '
        Me.tsbExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExit.Image = My.Resources.Resources._Exit
        Me.tsbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Size = New System.Drawing.Size(23, 22)
        Me.tsbExit.Text = "閉じる"
        '
        'cmbSubTotalLevel
        '
        Me.cmbSubTotalLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubTotalLevel.Enabled = False
        Me.cmbSubTotalLevel.FormattingEnabled = True
        Me.cmbSubTotalLevel.Items.AddRange(New Object() {"Level1", "Level2", "Level3"})
        Me.cmbSubTotalLevel.Location = New System.Drawing.Point(119, 108)
        Me.cmbSubTotalLevel.Name = "cmbSubTotalLevel"
        Me.cmbSubTotalLevel.Size = New System.Drawing.Size(264, 20)
        Me.cmbSubTotalLevel.TabIndex = 0
        '
        'lblDemandList
        '
        Me.lblDemandList.AutoSize = True
        CustomFormatter8.FormatPattern = ""
        Me.lblDemandList.CustomFormatter = CustomFormatter8
        Me.lblDemandList.Location = New System.Drawing.Point(16, 62)
        Me.lblDemandList.Name = "lblDemandList"
        Me.lblDemandList.Size = New System.Drawing.Size(65, 12)
        Me.lblDemandList.TabIndex = 6
        Me.lblDemandList.Text = "請求先リスト"
        Me.lblDemandList.Value = "請求先リスト"
        '
        'lblSubTotalLevel
        '
        Me.lblSubTotalLevel.AutoSize = True
        CustomFormatter9.FormatPattern = ""
        Me.lblSubTotalLevel.CustomFormatter = CustomFormatter9
        Me.lblSubTotalLevel.Location = New System.Drawing.Point(16, 112)
        Me.lblSubTotalLevel.Name = "lblSubTotalLevel"
        Me.lblSubTotalLevel.Size = New System.Drawing.Size(58, 12)
        Me.lblSubTotalLevel.TabIndex = 7
        Me.lblSubTotalLevel.Text = "小計レベル"
        Me.lblSubTotalLevel.Value = "小計レベル"
        '
        'cmbDemandList
        '
        Me.cmbDemandList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDemandList.FormattingEnabled = True
        Me.cmbDemandList.Location = New System.Drawing.Point(119, 59)
        Me.cmbDemandList.Name = "cmbDemandList"
        Me.cmbDemandList.Size = New System.Drawing.Size(264, 20)
        Me.cmbDemandList.TabIndex = 8
        '
        'lblSelectableList
        '
        Me.lblSelectableList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        CustomFormatter10.FormatPattern = ""
        Me.lblSelectableList.CustomFormatter = CustomFormatter10
        Me.lblSelectableList.Location = New System.Drawing.Point(12, 138)
        Me.lblSelectableList.Name = "lblSelectableList"
        Me.lblSelectableList.Size = New System.Drawing.Size(371, 23)
        Me.lblSelectableList.TabIndex = 9
        Me.lblSelectableList.Text = "選択可能機器一覧"
        Me.lblSelectableList.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSelectableList.Value = "選択可能機器一覧"
        '
        'lblTallyClassification
        '
        Me.lblTallyClassification.AutoSize = True
        CustomFormatter11.FormatPattern = ""
        Me.lblTallyClassification.CustomFormatter = CustomFormatter11
        Me.lblTallyClassification.Location = New System.Drawing.Point(16, 88)
        Me.lblTallyClassification.Name = "lblTallyClassification"
        Me.lblTallyClassification.Size = New System.Drawing.Size(53, 12)
        Me.lblTallyClassification.TabIndex = 6
        Me.lblTallyClassification.Text = "集計区分"
        Me.lblTallyClassification.Value = "集計区分"
        '
        'cmbTallyClassification
        '
        Me.cmbTallyClassification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTallyClassification.FormattingEnabled = True
        Me.cmbTallyClassification.Location = New System.Drawing.Point(119, 83)
        Me.cmbTallyClassification.Name = "cmbTallyClassification"
        Me.cmbTallyClassification.Size = New System.Drawing.Size(264, 20)
        Me.cmbTallyClassification.TabIndex = 8
        '
        'ZoneTreeView
        '
        Me.ZoneTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZoneTreeView.HideSelection = False
        Me.ZoneTreeView.ImageIndex = 0
        Me.ZoneTreeView.ImageList = Me.NodeImageList
        Me.ZoneTreeView.Location = New System.Drawing.Point(0, 0)
        Me.ZoneTreeView.Name = "ZoneTreeView"
        TreeNode1_8.Name = "ノード0"
        TreeNode1_8.Text = "ノード0"
        Me.ZoneTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1_8})
        Me.ZoneTreeView.SelectedImageIndex = 0
        Me.ZoneTreeView.ShowNodeToolTips = True
        Me.ZoneTreeView.Size = New System.Drawing.Size(371, 343)
        Me.ZoneTreeView.TabIndex = 5
        '
        'NodeImageList
        '
        Me.NodeImageList.ImageStream = CType(resources.GetObject("NodeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.NodeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.NodeImageList.Images.SetKeyName(0, "on")
        Me.NodeImageList.Images.SetKeyName(1, "off")
        Me.NodeImageList.Images.SetKeyName(2, "none")
        Me.NodeImageList.Images.SetKeyName(3, "mix")
        '
        'pnlZone
        '
        Me.pnlZone.Controls.Add(Me.ZoneTreeView)
        Me.pnlZone.Location = New System.Drawing.Point(12, 164)
        Me.pnlZone.Name = "pnlZone"
        Me.pnlZone.Size = New System.Drawing.Size(371, 343)
        Me.pnlZone.TabIndex = 10
        '
        'TenantSettingDialog
        '
        Me.ClientSize = New System.Drawing.Size(398, 532)
        Me.Controls.Add(Me.pnlZone)
        Me.Controls.Add(Me.lblSelectableList)
        Me.Controls.Add(Me.cmbTallyClassification)
        Me.Controls.Add(Me.cmbDemandList)
        Me.Controls.Add(Me.cmbSubTotalLevel)
        Me.Controls.Add(Me.lblSubTotalLevel)
        Me.Controls.Add(Me.lblTallyClassification)
        Me.Controls.Add(Me.lblDemandList)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "TenantSettingDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "請求先名称設定"
        Me.Controls.SetChildIndex(Me.MenuStrip1, 0)
        Me.Controls.SetChildIndex(Me.ToolStrip1, 0)
        Me.Controls.SetChildIndex(Me.lblDemandList, 0)
        Me.Controls.SetChildIndex(Me.lblTallyClassification, 0)
        Me.Controls.SetChildIndex(Me.lblSubTotalLevel, 0)
        Me.Controls.SetChildIndex(Me.cmbSubTotalLevel, 0)
        Me.Controls.SetChildIndex(Me.cmbDemandList, 0)
        Me.Controls.SetChildIndex(Me.cmbTallyClassification, 0)
        Me.Controls.SetChildIndex(Me.lblSelectableList, 0)
        Me.Controls.SetChildIndex(Me.pnlZone, 0)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlZone.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAppend As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmbSubTotalLevel As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents ZoneTreeView As Midarel.SFC.UI.Forms.Control.ZoneTreeView
    Friend WithEvents TreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OperationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblDemandList As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents lblSubTotalLevel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents cmbDemandList As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents lblSelectableList As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents TreeAppendToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TreeDeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTallyClassification As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents cmbTallyClassification As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents TreeEditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents FileSaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlZone As PSC.Framework.UI.Forms.Control.BasicPanel
    Friend WithEvents NodeImageList As System.Windows.Forms.ImageList
End Class
