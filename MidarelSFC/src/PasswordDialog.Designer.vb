<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PasswordDialog
    Inherits Midarel.SFC.BaseWindow

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim CustomFormatter1 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter2 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Me.OkActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.CancelActionButton = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.MessageLabel = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.PasswordTextBox = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.SuspendLayout()
        '
        'OkActionButton
        '
        Me.OkActionButton.Location = New System.Drawing.Point(289, 11)
        Me.OkActionButton.Name = "OkActionButton"
        Me.OkActionButton.Size = New System.Drawing.Size(93, 23)
        Me.OkActionButton.TabIndex = 2
        Me.OkActionButton.Text = "OK"
        Me.OkActionButton.UseVisualStyleBackColor = True
        '
        'CancelActionButton
        '
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(289, 42)
        Me.CancelActionButton.Name = "CancelActionButton"
        Me.CancelActionButton.Size = New System.Drawing.Size(93, 23)
        Me.CancelActionButton.TabIndex = 3
        Me.CancelActionButton.Text = "Cancel"
        Me.CancelActionButton.UseVisualStyleBackColor = True
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        CustomFormatter1.FormatPattern = ""
        Me.MessageLabel.CustomFormatter = CustomFormatter1
        Me.MessageLabel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MessageLabel.DisabledForeColor = System.Drawing.Color.Empty
        Me.MessageLabel.Location = New System.Drawing.Point(12, 15)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(96, 12)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.Text = "Enter a password."
        Me.MessageLabel.Value = "Enter a password."
        '
        'PasswordTextBox
        '
        CustomFormatter2.FormatPattern = ""
        Me.PasswordTextBox.CustomFormatter = CustomFormatter2
        Me.PasswordTextBox.DefaultValue = ""
        Me.PasswordTextBox.DisabledBackColor = System.Drawing.Color.Empty
        Me.PasswordTextBox.DisabledForeColor = System.Drawing.Color.Gray
        Me.PasswordTextBox.Location = New System.Drawing.Point(12, 44)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(269, 19)
        Me.PasswordTextBox.TabIndex = 1
        '
        'PasswordDialog
        '
        Me.AcceptButton = Me.OkActionButton
        Me.CancelButton = Me.CancelActionButton
        Me.ClientSize = New System.Drawing.Size(394, 95)
        Me.Controls.Add(Me.OkActionButton)
        Me.Controls.Add(Me.CancelActionButton)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PasswordDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Password Entry"
        Me.Controls.SetChildIndex(Me.PasswordTextBox, 0)
        Me.Controls.SetChildIndex(Me.MessageLabel, 0)
        Me.Controls.SetChildIndex(Me.CancelActionButton, 0)
        Me.Controls.SetChildIndex(Me.OkActionButton, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents CancelActionButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents MessageLabel As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents PasswordTextBox As PSC.Framework.UI.Forms.Control.BasicTextBox
End Class
