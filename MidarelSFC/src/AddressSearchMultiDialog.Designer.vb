<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressSearchMultiDialog
    Inherits Midarel.SFC.BaseWindow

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
        Dim CustomFormatter1 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter()
        Dim CustomFormatter2 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter()
        Me.DeviceSearchButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.IpAddressLabel = New PSC.Framework.UI.Forms.Control.BasicLabel()
        Me.MessageLable = New PSC.Framework.UI.Forms.Control.BasicLabel()
        Me.CloseButton = New PSC.Framework.UI.Forms.Control.BasicButton()
        Me.DeviceSearchBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.ResultListView = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'DeviceSearchButton
        '
        Me.DeviceSearchButton.Location = New System.Drawing.Point(12, 52)
        Me.DeviceSearchButton.Name = "DeviceSearchButton"
        Me.DeviceSearchButton.Size = New System.Drawing.Size(108, 35)
        Me.DeviceSearchButton.TabIndex = 10
        Me.DeviceSearchButton.Text = "device search"
        Me.DeviceSearchButton.UseVisualStyleBackColor = True
        '
        'IpAddressLabel
        '
        Me.IpAddressLabel.AutoSize = True
        CustomFormatter1.FormatPattern = ""
        Me.IpAddressLabel.CustomFormatter = CustomFormatter1
        Me.IpAddressLabel.Location = New System.Drawing.Point(135, 52)
        Me.IpAddressLabel.Name = "IpAddressLabel"
        Me.IpAddressLabel.Size = New System.Drawing.Size(58, 12)
        Me.IpAddressLabel.TabIndex = 8
        Me.IpAddressLabel.Text = "ip address"
        Me.IpAddressLabel.Value = "ip address"
        '
        'MessageLable
        '
        Me.MessageLable.AutoSize = True
        CustomFormatter2.FormatPattern = ""
        Me.MessageLable.CustomFormatter = CustomFormatter2
        Me.MessageLable.Location = New System.Drawing.Point(12, 9)
        Me.MessageLable.Name = "MessageLable"
        Me.MessageLable.Size = New System.Drawing.Size(83, 12)
        Me.MessageLable.TabIndex = 11
        Me.MessageLable.Text = "address search" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.MessageLable.Value = "address search" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(12, 155)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(108, 35)
        Me.CloseButton.TabIndex = 12
        Me.CloseButton.Text = "close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'DeviceSearchBackgroundWorker
        '
        '
        'ResultListView
        '
        Me.ResultListView.HideSelection = False
        Me.ResultListView.LabelWrap = False
        Me.ResultListView.Location = New System.Drawing.Point(137, 73)
        Me.ResultListView.MultiSelect = False
        Me.ResultListView.Name = "ResultListView"
        Me.ResultListView.Size = New System.Drawing.Size(235, 117)
        Me.ResultListView.TabIndex = 13
        Me.ResultListView.UseCompatibleStateImageBehavior = False
        Me.ResultListView.View = System.Windows.Forms.View.List
        '
        'AddressSearchMultiDialog
        '
        Me.ClientSize = New System.Drawing.Size(384, 202)
        Me.Controls.Add(Me.ResultListView)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.MessageLable)
        Me.Controls.Add(Me.DeviceSearchButton)
        Me.Controls.Add(Me.IpAddressLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddressSearchMultiDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Controls.SetChildIndex(Me.IpAddressLabel, 0)
        Me.Controls.SetChildIndex(Me.DeviceSearchButton, 0)
        Me.Controls.SetChildIndex(Me.MessageLable, 0)
        Me.Controls.SetChildIndex(Me.CloseButton, 0)
        Me.Controls.SetChildIndex(Me.ResultListView, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DeviceSearchButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents IpAddressLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents MessageLable As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents CloseButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DeviceSearchBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ResultListView As System.Windows.Forms.ListView
End Class
