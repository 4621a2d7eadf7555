<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpgradeConfirmDialog
    Inherits BaseWindow

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim CustomFormatter1 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter2 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Me.MessageLabel = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.BrowseButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.FolderTextBox = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.CancelActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.OkActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.SuspendLayout()
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        CustomFormatter1.FormatPattern = ""
        Me.MessageLabel.CustomFormatter = CustomFormatter1
        Me.MessageLabel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MessageLabel.DisabledForeColor = System.Drawing.Color.Empty
        Me.MessageLabel.Location = New System.Drawing.Point(10, 9)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(132, 12)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.Text = "フォルダを選択してください。"
        Me.MessageLabel.Value = "フォルダを選択してください。"
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(309, 26)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(93, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "Browse"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'FolderTextBox
        '
        Me.FolderTextBox.BackColor = System.Drawing.SystemColors.Window
        CustomFormatter2.FormatPattern = ""
        Me.FolderTextBox.CustomFormatter = CustomFormatter2
        Me.FolderTextBox.DefaultValue = ""
        Me.FolderTextBox.DisabledBackColor = System.Drawing.Color.Empty
        Me.FolderTextBox.DisabledForeColor = System.Drawing.Color.Gray
        Me.FolderTextBox.Location = New System.Drawing.Point(12, 28)
        Me.FolderTextBox.Name = "FolderTextBox"
        Me.FolderTextBox.ReadOnly = True
        Me.FolderTextBox.Size = New System.Drawing.Size(291, 19)
        Me.FolderTextBox.TabIndex = 1
        '
        'CancelActionButton
        '
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(309, 70)
        Me.CancelActionButton.Name = "CancelActionButton"
        Me.CancelActionButton.Size = New System.Drawing.Size(93, 23)
        Me.CancelActionButton.TabIndex = 4
        Me.CancelActionButton.Text = "Cancel"
        Me.CancelActionButton.UseVisualStyleBackColor = True
        '
        'OkActionButton
        '
        Me.OkActionButton.Location = New System.Drawing.Point(210, 70)
        Me.OkActionButton.Name = "OkActionButton"
        Me.OkActionButton.Size = New System.Drawing.Size(93, 23)
        Me.OkActionButton.TabIndex = 3
        Me.OkActionButton.Text = "OK"
        Me.OkActionButton.UseVisualStyleBackColor = True
        '
        'UpgradeConfirmDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(414, 105)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.FolderTextBox)
        Me.Controls.Add(Me.CancelActionButton)
        Me.Controls.Add(Me.OkActionButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpgradeConfirmDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "バージョンアップフォルダ確認"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MessageLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents BrowseButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents FolderTextBox As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents CancelActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents OkActionButton As PSC.Framework.UI.Forms.Control.BasicButton
End Class
