<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessProgressDialog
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.ProgressPanel = New System.Windows.Forms.Panel
        Me.ProcessLabel = New System.Windows.Forms.Label
        Me.ProcessProgressBar = New System.Windows.Forms.ProgressBar
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MessageLabel
        '
        Me.MessageLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessageLabel.Location = New System.Drawing.Point(11, 8)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(376, 26)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressPanel
        '
        Me.ProgressPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ProgressPanel.Controls.Add(Me.MessageLabel)
        Me.ProgressPanel.Controls.Add(Me.ProcessLabel)
        Me.ProgressPanel.Controls.Add(Me.ProcessProgressBar)
        Me.ProgressPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressPanel.Location = New System.Drawing.Point(0, 0)
        Me.ProgressPanel.Name = "ProgressPanel"
        Me.ProgressPanel.Size = New System.Drawing.Size(400, 78)
        Me.ProgressPanel.TabIndex = 1
        '
        'ProcessLabel
        '
        Me.ProcessLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessLabel.Location = New System.Drawing.Point(11, 65)
        Me.ProcessLabel.Name = "ProcessLabel"
        Me.ProcessLabel.Size = New System.Drawing.Size(376, 26)
        Me.ProcessLabel.TabIndex = 2
        Me.ProcessLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProcessProgressBar
        '
        Me.ProcessProgressBar.Location = New System.Drawing.Point(11, 37)
        Me.ProcessProgressBar.Name = "ProcessProgressBar"
        Me.ProcessProgressBar.Size = New System.Drawing.Size(376, 25)
        Me.ProcessProgressBar.Step = 1
        Me.ProcessProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProcessProgressBar.TabIndex = 1
        '
        'ProgressTimer
        '
        '
        'ProcessProgressDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(400, 100)
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProcessProgressDialog"
        Me.SavePosition = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ProgressDialog"
        Me.Controls.SetChildIndex(Me.ProgressPanel, 0)
        Me.ProgressPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressPanel As System.Windows.Forms.Panel
    Friend WithEvents ProcessProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressTimer As System.Windows.Forms.Timer
    Friend WithEvents ProcessLabel As System.Windows.Forms.Label
End Class
