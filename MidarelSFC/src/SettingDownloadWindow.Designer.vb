<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingDownloadWindow
    Inherits Midarel.SFC.BaseWindow

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim CustomFormatter1 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter()
        Dim CustomFormatter2 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter()
        Dim CustomFormatter3 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter()
        Dim CustomFormatter4 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter()
        Me.FileGroupBox = New PSC.Framework.UI.Forms.Control.BasicGroupBox()
        Me.TargetSystemModelComboBox = New PSC.Framework.UI.Forms.Control.BasicComboBox()
        Me.TargetSystemModelLabel = New PSC.Framework.UI.Forms.Control.BasicLabel()
        Me.TargetSystemComboBox = New PSC.Framework.UI.Forms.Control.BasicComboBox()
        Me.TargetSystemLabel = New PSC.Framework.UI.Forms.Control.BasicLabel()
        Me.DownloadFolderBrowseButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.DownloadFolderTextBox = New PSC.Framework.UI.Forms.Control.BasicTextBox()
        Me.AddressGroupBox = New PSC.Framework.UI.Forms.Control.BasicGroupBox()
        Me.PingButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.IpAddressNetworkBox = New PSC.Framework.UI.Forms.Control.NetworkBox()
        Me.IpAddressLabel = New PSC.Framework.UI.Forms.Control.BasicLabel()
        Me.DownloadFolderGroupBox = New PSC.Framework.UI.Forms.Control.BasicGroupBox()
        Me.CancelActionButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.DownloadButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.PingBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.FileGroupBox.SuspendLayout()
        Me.AddressGroupBox.SuspendLayout()
        Me.DownloadFolderGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileGroupBox
        '
        Me.FileGroupBox.Controls.Add(Me.TargetSystemModelComboBox)
        Me.FileGroupBox.Controls.Add(Me.TargetSystemModelLabel)
        Me.FileGroupBox.Controls.Add(Me.TargetSystemComboBox)
        Me.FileGroupBox.Controls.Add(Me.TargetSystemLabel)
        Me.FileGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.FileGroupBox.Name = "FileGroupBox"
        Me.FileGroupBox.Size = New System.Drawing.Size(631, 87)
        Me.FileGroupBox.TabIndex = 0
        Me.FileGroupBox.TabStop = False
        Me.FileGroupBox.Text = "file setting"
        '
        'TargetSystemModelComboBox
        '
        Me.TargetSystemModelComboBox.DropDownHeight = 144
        Me.TargetSystemModelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetSystemModelComboBox.FormattingEnabled = True
        Me.TargetSystemModelComboBox.IntegralHeight = False
        Me.TargetSystemModelComboBox.ItemHeight = 12
        Me.TargetSystemModelComboBox.Location = New System.Drawing.Point(142, 50)
        Me.TargetSystemModelComboBox.Name = "TargetSystemModelComboBox"
        Me.TargetSystemModelComboBox.Size = New System.Drawing.Size(240, 20)
        Me.TargetSystemModelComboBox.TabIndex = 12
        '
        'TargetSystemModelLabel
        '
        Me.TargetSystemModelLabel.AutoSize = True
        CustomFormatter1.FormatPattern = ""
        Me.TargetSystemModelLabel.CustomFormatter = CustomFormatter1
        Me.TargetSystemModelLabel.Location = New System.Drawing.Point(8, 53)
        Me.TargetSystemModelLabel.Name = "TargetSystemModelLabel"
        Me.TargetSystemModelLabel.Size = New System.Drawing.Size(35, 12)
        Me.TargetSystemModelLabel.TabIndex = 11
        Me.TargetSystemModelLabel.Text = "model"
        Me.TargetSystemModelLabel.Value = "model"
        '
        'TargetSystemComboBox
        '
        Me.TargetSystemComboBox.DropDownHeight = 144
        Me.TargetSystemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetSystemComboBox.FormattingEnabled = True
        Me.TargetSystemComboBox.IntegralHeight = False
        Me.TargetSystemComboBox.ItemHeight = 12
        Me.TargetSystemComboBox.Location = New System.Drawing.Point(142, 20)
        Me.TargetSystemComboBox.Name = "TargetSystemComboBox"
        Me.TargetSystemComboBox.Size = New System.Drawing.Size(240, 20)
        Me.TargetSystemComboBox.TabIndex = 7
        '
        'TargetSystemLabel
        '
        Me.TargetSystemLabel.AutoSize = True
        CustomFormatter2.FormatPattern = ""
        Me.TargetSystemLabel.CustomFormatter = CustomFormatter2
        Me.TargetSystemLabel.Location = New System.Drawing.Point(8, 23)
        Me.TargetSystemLabel.Name = "TargetSystemLabel"
        Me.TargetSystemLabel.Size = New System.Drawing.Size(27, 12)
        Me.TargetSystemLabel.TabIndex = 6
        Me.TargetSystemLabel.Text = "type"
        Me.TargetSystemLabel.Value = "type"
        '
        'DownloadFolderBrowseButton
        '
        Me.DownloadFolderBrowseButton.Location = New System.Drawing.Point(538, 23)
        Me.DownloadFolderBrowseButton.Name = "DownloadFolderBrowseButton"
        Me.DownloadFolderBrowseButton.Size = New System.Drawing.Size(85, 23)
        Me.DownloadFolderBrowseButton.TabIndex = 2
        Me.DownloadFolderBrowseButton.Text = "browse"
        Me.DownloadFolderBrowseButton.UseVisualStyleBackColor = True
        '
        'DownloadFolderTextBox
        '
        Me.DownloadFolderTextBox.BackColor = System.Drawing.SystemColors.Window
        CustomFormatter3.FormatPattern = ""
        Me.DownloadFolderTextBox.CustomFormatter = CustomFormatter3
        Me.DownloadFolderTextBox.Location = New System.Drawing.Point(142, 25)
        Me.DownloadFolderTextBox.Name = "DownloadFolderTextBox"
        Me.DownloadFolderTextBox.ReadOnly = True
        Me.DownloadFolderTextBox.Size = New System.Drawing.Size(388, 19)
        Me.DownloadFolderTextBox.TabIndex = 1
        '
        'AddressGroupBox
        '
        Me.AddressGroupBox.Controls.Add(Me.PingButton)
        Me.AddressGroupBox.Controls.Add(Me.IpAddressNetworkBox)
        Me.AddressGroupBox.Controls.Add(Me.IpAddressLabel)
        Me.AddressGroupBox.Location = New System.Drawing.Point(12, 105)
        Me.AddressGroupBox.Name = "AddressGroupBox"
        Me.AddressGroupBox.Size = New System.Drawing.Size(631, 54)
        Me.AddressGroupBox.TabIndex = 1
        Me.AddressGroupBox.TabStop = False
        Me.AddressGroupBox.Text = "address setting"
        '
        'PingButton
        '
        Me.PingButton.Location = New System.Drawing.Point(290, 19)
        Me.PingButton.Name = "PingButton"
        Me.PingButton.Size = New System.Drawing.Size(92, 23)
        Me.PingButton.TabIndex = 2
        Me.PingButton.Text = "Ping"
        Me.PingButton.UseVisualStyleBackColor = True
        '
        'IpAddressNetworkBox
        '
        Me.IpAddressNetworkBox.AllowInternalTab = False
        Me.IpAddressNetworkBox.AutoHeight = True
        Me.IpAddressNetworkBox.BackColor = System.Drawing.SystemColors.Window
        Me.IpAddressNetworkBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.IpAddressNetworkBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IpAddressNetworkBox.Location = New System.Drawing.Point(142, 21)
        Me.IpAddressNetworkBox.MinimumSize = New System.Drawing.Size(90, 19)
        Me.IpAddressNetworkBox.Name = "IpAddressNetworkBox"
        Me.IpAddressNetworkBox.ReadOnly = False
        Me.IpAddressNetworkBox.Size = New System.Drawing.Size(128, 19)
        Me.IpAddressNetworkBox.TabIndex = 1
        Me.IpAddressNetworkBox.Text = "..."
        '
        'IpAddressLabel
        '
        Me.IpAddressLabel.AutoSize = True
        CustomFormatter4.FormatPattern = ""
        Me.IpAddressLabel.CustomFormatter = CustomFormatter4
        Me.IpAddressLabel.Location = New System.Drawing.Point(8, 24)
        Me.IpAddressLabel.Name = "IpAddressLabel"
        Me.IpAddressLabel.Size = New System.Drawing.Size(59, 12)
        Me.IpAddressLabel.TabIndex = 0
        Me.IpAddressLabel.Text = "IP address"
        Me.IpAddressLabel.Value = "IP address"
        '
        'DownloadFolderGroupBox
        '
        Me.DownloadFolderGroupBox.Controls.Add(Me.DownloadFolderBrowseButton)
        Me.DownloadFolderGroupBox.Controls.Add(Me.DownloadFolderTextBox)
        Me.DownloadFolderGroupBox.Location = New System.Drawing.Point(12, 165)
        Me.DownloadFolderGroupBox.Name = "DownloadFolderGroupBox"
        Me.DownloadFolderGroupBox.Padding = New System.Windows.Forms.Padding(10)
        Me.DownloadFolderGroupBox.Size = New System.Drawing.Size(631, 59)
        Me.DownloadFolderGroupBox.TabIndex = 2
        Me.DownloadFolderGroupBox.TabStop = False
        Me.DownloadFolderGroupBox.Text = "download folder"
        '
        'CancelActionButton
        '
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(551, 239)
        Me.CancelActionButton.Name = "CancelActionButton"
        Me.CancelActionButton.Size = New System.Drawing.Size(84, 24)
        Me.CancelActionButton.TabIndex = 5
        Me.CancelActionButton.Text = "cancel"
        Me.CancelActionButton.UseVisualStyleBackColor = True
        '
        'DownloadButton
        '
        Me.DownloadButton.Location = New System.Drawing.Point(455, 239)
        Me.DownloadButton.Name = "DownloadButton"
        Me.DownloadButton.Size = New System.Drawing.Size(84, 24)
        Me.DownloadButton.TabIndex = 4
        Me.DownloadButton.Text = "download"
        Me.DownloadButton.UseVisualStyleBackColor = True
        '
        'SettingDownloadWindow
        '
        Me.CancelButton = Me.CancelActionButton
        Me.ClientSize = New System.Drawing.Size(658, 299)
        Me.Controls.Add(Me.CancelActionButton)
        Me.Controls.Add(Me.DownloadButton)
        Me.Controls.Add(Me.DownloadFolderGroupBox)
        Me.Controls.Add(Me.AddressGroupBox)
        Me.Controls.Add(Me.FileGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingDownloadWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "download setting"
        Me.Controls.SetChildIndex(Me.FileGroupBox, 0)
        Me.Controls.SetChildIndex(Me.AddressGroupBox, 0)
        Me.Controls.SetChildIndex(Me.DownloadFolderGroupBox, 0)
        Me.Controls.SetChildIndex(Me.DownloadButton, 0)
        Me.Controls.SetChildIndex(Me.CancelActionButton, 0)
        Me.FileGroupBox.ResumeLayout(False)
        Me.FileGroupBox.PerformLayout()
        Me.AddressGroupBox.ResumeLayout(False)
        Me.AddressGroupBox.PerformLayout()
        Me.DownloadFolderGroupBox.ResumeLayout(False)
        Me.DownloadFolderGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileGroupBox As PSC.Framework.UI.Forms.Control.BasicGroupBox
    Friend WithEvents TargetSystemComboBox As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents TargetSystemLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents DownloadFolderBrowseButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DownloadFolderTextBox As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents AddressGroupBox As PSC.Framework.UI.Forms.Control.BasicGroupBox
    Friend WithEvents IpAddressNetworkBox As PSC.Framework.UI.Forms.Control.NetworkBox
    Friend WithEvents IpAddressLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents PingButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DownloadFolderGroupBox As PSC.Framework.UI.Forms.Control.BasicGroupBox
    Friend WithEvents CancelActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DownloadButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents PingBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents TargetSystemModelComboBox As PSC.Framework.UI.Forms.Control.BasicComboBox
    Friend WithEvents TargetSystemModelLabel As PSC.Framework.UI.Forms.Control.BasicLabel
End Class
