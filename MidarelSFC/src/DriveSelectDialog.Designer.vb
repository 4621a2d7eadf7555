Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DriveSelectDialog
    Inherits BaseWindow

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
        Me.OkActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.CancelActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.DriveListView = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'OkActionButton
        '
        Me.OkActionButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkActionButton.Location = New System.Drawing.Point(46, 178)
        Me.OkActionButton.Name = "OkActionButton"
        Me.OkActionButton.Size = New System.Drawing.Size(82, 30)
        Me.OkActionButton.TabIndex = 1
        Me.OkActionButton.Text = "ok"
        Me.OkActionButton.UseVisualStyleBackColor = True
        '
        'CancelActionButton
        '
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(147, 178)
        Me.CancelActionButton.Name = "CancelActionButton"
        Me.CancelActionButton.Size = New System.Drawing.Size(82, 30)
        Me.CancelActionButton.TabIndex = 2
        Me.CancelActionButton.Text = "cencal"
        Me.CancelActionButton.UseVisualStyleBackColor = True
        '
        'DriveListView
        '
        Me.DriveListView.LabelWrap = False
        Me.DriveListView.Location = New System.Drawing.Point(12, 12)
        Me.DriveListView.MultiSelect = False
        Me.DriveListView.Name = "DriveListView"
        Me.DriveListView.Size = New System.Drawing.Size(251, 147)
        Me.DriveListView.TabIndex = 0
        Me.DriveListView.UseCompatibleStateImageBehavior = False
        Me.DriveListView.View = System.Windows.Forms.View.List
        '
        'DriveSelectDialog
        '
        Me.ClientSize = New System.Drawing.Size(275, 220)
        Me.Controls.Add(Me.DriveListView)
        Me.Controls.Add(Me.CancelActionButton)
        Me.Controls.Add(Me.OkActionButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DriveSelectDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Controls.SetChildIndex(Me.OkActionButton, 0)
        Me.Controls.SetChildIndex(Me.CancelActionButton, 0)
        Me.Controls.SetChildIndex(Me.DriveListView, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents CancelActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents DriveListView As System.Windows.Forms.ListView
End Class
