<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DemandNameSettingDialog
    Inherits BaseWindow

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DemandNameLabel = New System.Windows.Forms.Label
        Me.DemandNameTextBox = New System.Windows.Forms.TextBox
        Me.OkActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.CancelActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.SuspendLayout()
        Me.DemandNameLabel.AutoSize = True
        Me.DemandNameLabel.Location = New System.Drawing.Point(12, 18)
        Me.DemandNameLabel.Name = "DemandNameLabel"
        Me.DemandNameLabel.TabIndex = 0
        Me.DemandNameLabel.Text = "請求先名"
        Me.DemandNameTextBox.Location = New System.Drawing.Point(90, 15)
        Me.DemandNameTextBox.MaxLength = 32
        Me.DemandNameTextBox.Name = "DemandNameTextBox"
        Me.DemandNameTextBox.Size = New System.Drawing.Size(200, 19)
        Me.DemandNameTextBox.TabIndex = 1
        Me.OkActionButton.Location = New System.Drawing.Point(114, 52)
        Me.OkActionButton.Name = "OkActionButton"
        Me.OkActionButton.Size = New System.Drawing.Size(82, 30)
        Me.OkActionButton.TabIndex = 2
        Me.OkActionButton.Text = "OK"
        Me.OkActionButton.UseVisualStyleBackColor = True
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(208, 52)
        Me.CancelActionButton.Name = "CancelActionButton"
        Me.CancelActionButton.Size = New System.Drawing.Size(82, 30)
        Me.CancelActionButton.TabIndex = 3
        Me.CancelActionButton.Text = "キャンセル"
        Me.CancelActionButton.UseVisualStyleBackColor = True
        Me.AcceptButton = Me.OkActionButton
        Me.CancelButton = Me.CancelActionButton
        Me.ClientSize = New System.Drawing.Size(304, 116)
        Me.Controls.Add(Me.DemandNameLabel)
        Me.Controls.Add(Me.DemandNameTextBox)
        Me.Controls.Add(Me.OkActionButton)
        Me.Controls.Add(Me.CancelActionButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DemandNameSettingDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "請求先"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DemandNameLabel As System.Windows.Forms.Label
    Friend WithEvents DemandNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OkActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents CancelActionButton As PSC.Framework.UI.Forms.Control.BasicButton
End Class
