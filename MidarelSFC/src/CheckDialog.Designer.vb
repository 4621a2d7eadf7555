<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckDialog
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
        Dim CustomFormatter1 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Me.lblMessage = New PSC.Framework.UI.Forms.Control.BasicLabel
        Me.chkExecute = New PSC.Framework.UI.Forms.Control.BasicCheckBox
        Me.btnOK = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        CustomFormatter1.FormatPattern = ""
        Me.lblMessage.CustomFormatter = CustomFormatter1
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(151, 12)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "ファイルの出力が完了しました。"
        Me.lblMessage.Value = "ファイルの出力が完了しました。"
        '
        'chkExecute
        '
        Me.chkExecute.AutoSize = True
        Me.chkExecute.Location = New System.Drawing.Point(11, 32)
        Me.chkExecute.Name = "chkExecute"
        Me.chkExecute.Size = New System.Drawing.Size(168, 16)
        Me.chkExecute.TabIndex = 2
        Me.chkExecute.Text = "アップロード画面を起動する(&E)"
        Me.chkExecute.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(183, 56)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(82, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'CheckDialog
        '
        Me.ClientSize = New System.Drawing.Size(275, 83)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkExecute)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Controls.SetChildIndex(Me.lblMessage, 0)
        Me.Controls.SetChildIndex(Me.chkExecute, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As PSC.Framework.UI.Forms.Control.BasicLabel
    Friend WithEvents chkExecute As PSC.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents btnOK As PSC.Framework.UI.Forms.Control.BasicButton
End Class
