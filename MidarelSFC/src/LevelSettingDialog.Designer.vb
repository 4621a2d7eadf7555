<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LevelSettingDialog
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
        Dim CustomFormatter7 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter8 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter9 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter10 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Dim CustomFormatter11 As PSC.Framework.Globalization.Formatter.CustomFormatter = New PSC.Framework.Globalization.Formatter.CustomFormatter
        Me.chkZone1 = New PSC.Framework.UI.Forms.Control.BasicCheckBox
        Me.chkZone2 = New PSC.Framework.UI.Forms.Control.BasicCheckBox
        Me.chkZone3 = New PSC.Framework.UI.Forms.Control.BasicCheckBox
        Me.chkZone4 = New PSC.Framework.UI.Forms.Control.BasicCheckBox
        Me.chkZone5 = New PSC.Framework.UI.Forms.Control.BasicCheckBox
        Me.txtZone1Name = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.txtZone2Name = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.txtZone3Name = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.txtZone4Name = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.txtZone5Name = New PSC.Framework.UI.Forms.Control.BasicTextBox
        Me.btnOK = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.btnCancel = New PSC.Framework.UI.Forms.Control.BasicButton
        Me.grpSubTotalLevel = New PSC.Framework.UI.Forms.Control.BasicGroupBox
        Me.cmbSubTotalLevel = New PSC.Framework.UI.Forms.Control.BasicComboBox
        Me.grpSubTotalLevel.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkZone1
        '
        Me.chkZone1.AutoSize = True
        Me.chkZone1.Enabled = False
        Me.chkZone1.Location = New System.Drawing.Point(12, 12)
        Me.chkZone1.Name = "chkZone1"
        Me.chkZone1.Size = New System.Drawing.Size(15, 14)
        Me.chkZone1.TabIndex = 0
        Me.chkZone1.UseVisualStyleBackColor = True
        '
        'chkZone2
        '
        Me.chkZone2.AutoSize = True
        Me.chkZone2.Enabled = False
        Me.chkZone2.Location = New System.Drawing.Point(12, 44)
        Me.chkZone2.Name = "chkZone2"
        Me.chkZone2.Size = New System.Drawing.Size(15, 14)
        Me.chkZone2.TabIndex = 2
        Me.chkZone2.UseVisualStyleBackColor = True
        '
        'chkZone3
        '
        Me.chkZone3.AutoSize = True
        Me.chkZone3.Enabled = False
        Me.chkZone3.Location = New System.Drawing.Point(12, 76)
        Me.chkZone3.Name = "chkZone3"
        Me.chkZone3.Size = New System.Drawing.Size(15, 14)
        Me.chkZone3.TabIndex = 4
        Me.chkZone3.UseVisualStyleBackColor = True
        '
        'chkZone4
        '
        Me.chkZone4.AutoSize = True
        Me.chkZone4.Location = New System.Drawing.Point(12, 375)
        Me.chkZone4.Name = "chkZone4"
        Me.chkZone4.Size = New System.Drawing.Size(15, 14)
        Me.chkZone4.TabIndex = 4
        Me.chkZone4.UseVisualStyleBackColor = True
        '
        'chkZone5
        '
        Me.chkZone5.AutoSize = True
        Me.chkZone5.Location = New System.Drawing.Point(12, 407)
        Me.chkZone5.Name = "chkZone5"
        Me.chkZone5.Size = New System.Drawing.Size(15, 14)
        Me.chkZone5.TabIndex = 5
        Me.chkZone5.UseVisualStyleBackColor = True
        '
        'txtZone1Name
        '
        CustomFormatter7.FormatPattern = ""
        Me.txtZone1Name.CustomFormatter = CustomFormatter7
        Me.txtZone1Name.DefaultValue = ""
        Me.txtZone1Name.Enabled = False
        Me.txtZone1Name.Location = New System.Drawing.Point(43, 9)
        Me.txtZone1Name.MaxLength = 8
        Me.txtZone1Name.MaxLengthUnit = PSC.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.txtZone1Name.Name = "txtZone1Name"
        Me.txtZone1Name.Size = New System.Drawing.Size(237, 19)
        Me.txtZone1Name.TabIndex = 1
        '
        'txtZone2Name
        '
        CustomFormatter8.FormatPattern = ""
        Me.txtZone2Name.CustomFormatter = CustomFormatter8
        Me.txtZone2Name.DefaultValue = ""
        Me.txtZone2Name.Enabled = False
        Me.txtZone2Name.Location = New System.Drawing.Point(43, 41)
        Me.txtZone2Name.MaxLength = 8
        Me.txtZone2Name.MaxLengthUnit = PSC.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.txtZone2Name.Name = "txtZone2Name"
        Me.txtZone2Name.Size = New System.Drawing.Size(237, 19)
        Me.txtZone2Name.TabIndex = 3
        '
        'txtZone3Name
        '
        CustomFormatter9.FormatPattern = ""
        Me.txtZone3Name.CustomFormatter = CustomFormatter9
        Me.txtZone3Name.DefaultValue = ""
        Me.txtZone3Name.Enabled = False
        Me.txtZone3Name.Location = New System.Drawing.Point(43, 73)
        Me.txtZone3Name.MaxLength = 8
        Me.txtZone3Name.MaxLengthUnit = PSC.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.txtZone3Name.Name = "txtZone3Name"
        Me.txtZone3Name.Size = New System.Drawing.Size(237, 19)
        Me.txtZone3Name.TabIndex = 5
        '
        'txtZone4Name
        '
        CustomFormatter10.FormatPattern = ""
        Me.txtZone4Name.CustomFormatter = CustomFormatter10
        Me.txtZone4Name.DefaultValue = ""
        Me.txtZone4Name.Location = New System.Drawing.Point(43, 372)
        Me.txtZone4Name.MaxLength = 8
        Me.txtZone4Name.MaxLengthUnit = PSC.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.txtZone4Name.Name = "txtZone4Name"
        Me.txtZone4Name.Size = New System.Drawing.Size(237, 19)
        Me.txtZone4Name.TabIndex = 9
        '
        'txtZone5Name
        '
        CustomFormatter11.FormatPattern = ""
        Me.txtZone5Name.CustomFormatter = CustomFormatter11
        Me.txtZone5Name.DefaultValue = ""
        Me.txtZone5Name.Location = New System.Drawing.Point(43, 404)
        Me.txtZone5Name.MaxLength = 8
        Me.txtZone5Name.MaxLengthUnit = PSC.Framework.UI.Forms.Control.LengthUnit.Byte
        Me.txtZone5Name.Name = "txtZone5Name"
        Me.txtZone5Name.Size = New System.Drawing.Size(237, 19)
        Me.txtZone5Name.TabIndex = 10
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(43, 167)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 34)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(167, 167)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 34)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpSubTotalLevel
        '
        Me.grpSubTotalLevel.Controls.Add(Me.cmbSubTotalLevel)
        Me.grpSubTotalLevel.Location = New System.Drawing.Point(12, 108)
        Me.grpSubTotalLevel.Name = "grpSubTotalLevel"
        Me.grpSubTotalLevel.Size = New System.Drawing.Size(268, 49)
        Me.grpSubTotalLevel.TabIndex = 11
        Me.grpSubTotalLevel.TabStop = False
        Me.grpSubTotalLevel.Text = "小計レベル"
        '
        'cmbSubTotalLevel
        '
        Me.cmbSubTotalLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubTotalLevel.FormattingEnabled = True
        Me.cmbSubTotalLevel.Location = New System.Drawing.Point(15, 18)
        Me.cmbSubTotalLevel.Name = "cmbSubTotalLevel"
        Me.cmbSubTotalLevel.Size = New System.Drawing.Size(247, 20)
        Me.cmbSubTotalLevel.TabIndex = 0
        '
        'LevelSettingDialog
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(296, 235)
        Me.Controls.Add(Me.grpSubTotalLevel)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtZone5Name)
        Me.Controls.Add(Me.txtZone4Name)
        Me.Controls.Add(Me.txtZone3Name)
        Me.Controls.Add(Me.txtZone2Name)
        Me.Controls.Add(Me.txtZone1Name)
        Me.Controls.Add(Me.chkZone5)
        Me.Controls.Add(Me.chkZone4)
        Me.Controls.Add(Me.chkZone3)
        Me.Controls.Add(Me.chkZone2)
        Me.Controls.Add(Me.chkZone1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LevelSettingDialog"
        Me.SavePosition = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "階層数・名称設定"
        Me.Controls.SetChildIndex(Me.chkZone1, 0)
        Me.Controls.SetChildIndex(Me.chkZone2, 0)
        Me.Controls.SetChildIndex(Me.chkZone3, 0)
        Me.Controls.SetChildIndex(Me.chkZone4, 0)
        Me.Controls.SetChildIndex(Me.chkZone5, 0)
        Me.Controls.SetChildIndex(Me.txtZone1Name, 0)
        Me.Controls.SetChildIndex(Me.txtZone2Name, 0)
        Me.Controls.SetChildIndex(Me.txtZone3Name, 0)
        Me.Controls.SetChildIndex(Me.txtZone4Name, 0)
        Me.Controls.SetChildIndex(Me.txtZone5Name, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.grpSubTotalLevel, 0)
        Me.grpSubTotalLevel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkZone1 As PSC.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents chkZone2 As PSC.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents chkZone3 As PSC.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents chkZone4 As PSC.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents chkZone5 As PSC.Framework.UI.Forms.Control.BasicCheckBox
    Friend WithEvents txtZone1Name As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents txtZone2Name As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents txtZone3Name As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents txtZone4Name As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents txtZone5Name As PSC.Framework.UI.Forms.Control.BasicTextBox
    Friend WithEvents btnOK As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents btnCancel As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents grpSubTotalLevel As PSC.Framework.UI.Forms.Control.BasicGroupBox
    Friend WithEvents cmbSubTotalLevel As PSC.Framework.UI.Forms.Control.BasicComboBox
End Class
