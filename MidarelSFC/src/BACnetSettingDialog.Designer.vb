<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BACnetSettingDialog
    Inherits Midarel.SFC.BaseWindow

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BACnetSettingDialog))
        Dim MessageManager1 As PSC.Framework.UI.Forms.Control.MessageManager = New PSC.Framework.UI.Forms.Control.MessageManager()
        Dim SheetSetting1 As Midarel.SFC.Entity.SheetSetting = New Midarel.SFC.Entity.SheetSetting()
        Dim SheetInputCollection1 As Midarel.SFC.Entity.SheetInputCollection = New Midarel.SFC.Entity.SheetInputCollection()
        Dim SheetSizeCollection1 As Midarel.SFC.Entity.SheetSizeCollection = New Midarel.SFC.Entity.SheetSizeCollection()
        Dim ColumnCompare1 As PSC.Framework.UI.Forms.Control.ColumnCompare = New PSC.Framework.UI.Forms.Control.ColumnCompare()
        Me.OKActionButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.CancelActionButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.DefaultButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.BACnetSheet = New Midarel.SFC.UI.Forms.Control.SettingSheet()
        Me.SheetPanel = New System.Windows.Forms.Panel()
        Me.ButtonPanel.SuspendLayout()
        CType(Me.BACnetSheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKActionButton
        '
        Me.OKActionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKActionButton.Location = New System.Drawing.Point(417, 12)
        Me.OKActionButton.Name = "OKActionButton"
        Me.OKActionButton.Size = New System.Drawing.Size(100, 25)
        Me.OKActionButton.TabIndex = 25
        Me.OKActionButton.Text = "ok"
        Me.OKActionButton.UseVisualStyleBackColor = True
        '
        'CancelActionButton
        '
        Me.CancelActionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(531, 12)
        Me.CancelActionButton.Name = "CancelActionButton"
        Me.CancelActionButton.Size = New System.Drawing.Size(100, 25)
        Me.CancelActionButton.TabIndex = 26
        Me.CancelActionButton.Text = "cancel"
        Me.CancelActionButton.UseVisualStyleBackColor = True
        '
        'DefaultButton
        '
        Me.DefaultButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DefaultButton.Location = New System.Drawing.Point(3, 12)
        Me.DefaultButton.Name = "DefaultButton"
        Me.DefaultButton.Size = New System.Drawing.Size(150, 25)
        Me.DefaultButton.TabIndex = 27
        Me.DefaultButton.Text = "default"
        Me.DefaultButton.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OKActionButton)
        Me.ButtonPanel.Controls.Add(Me.DefaultButton)
        Me.ButtonPanel.Controls.Add(Me.CancelActionButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 402)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(634, 48)
        Me.ButtonPanel.TabIndex = 28
        '
        'BACnetSheet
        '
        Me.BACnetSheet.AllowDragDropRange = False
        Me.BACnetSheet.AllowDropDown = False
        Me.BACnetSheet.Data = CType(resources.GetObject("BACnetSheet.Data"), GrapeCity.Win.ElTabelleSheet.SheetData)
        Me.BACnetSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BACnetSheet.ExclusionString = "\/:;*?""'&<>|,#"
        Me.BACnetSheet.IsRunning = False
        Me.BACnetSheet.Location = New System.Drawing.Point(3, 3)
        MessageManager1.Resource = Nothing
        Me.BACnetSheet.MessageManager = MessageManager1
        Me.BACnetSheet.Name = "BACnetSheet"
        Me.BACnetSheet.Reentrant = True
        SheetInputCollection1.Capacity = 0
        SheetSetting1.SheetInputCollection = SheetInputCollection1
        SheetSizeCollection1.Capacity = 0
        SheetSetting1.SheetSizeCollection = SheetSizeCollection1
        Me.BACnetSheet.SheetSetting = SheetSetting1
        Me.BACnetSheet.Size = New System.Drawing.Size(628, 399)
        Me.BACnetSheet.SortEnabled = False
        Me.BACnetSheet.SortKey = -1
        Me.BACnetSheet.SortKeyCompare = ColumnCompare1
        Me.BACnetSheet.SortKeyOrder = CType(0, GrapeCity.Win.ElTabelleSheet.SortOrder)
        Me.BACnetSheet.SystemType = Midarel.SystemTypes.all
        Me.BACnetSheet.TabIndex = 29
        '
        'SheetPanel
        '
        Me.SheetPanel.Controls.Add(Me.BACnetSheet)
        Me.SheetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetPanel.Name = "SheetPanel"
        Me.SheetPanel.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.SheetPanel.Size = New System.Drawing.Size(634, 402)
        Me.SheetPanel.TabIndex = 30
        '
        'BACnetSettingDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(634, 472)
        Me.Controls.Add(Me.SheetPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BACnetSettingDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "bacnet setting"
        Me.Controls.SetChildIndex(Me.ButtonPanel, 0)
        Me.Controls.SetChildIndex(Me.SheetPanel, 0)
        Me.ButtonPanel.ResumeLayout(False)
        CType(Me.BACnetSheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents CancelActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DefaultButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents BACnetSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents SheetPanel As System.Windows.Forms.Panel

End Class
