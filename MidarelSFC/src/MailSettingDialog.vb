Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms.Control

''' <summary>
''' メール設定ダイアログ: edits Settings.MailSetting through the mail setting panel that the model
''' supports (several send authentications, or POP before SMTP only). The panel writes into the
''' settings only when OK passes its check, so Cancel leaves them as they were.
''' </summary>
Public Class MailSettingDialog
    Inherits BaseWindow

    Private _mailControl As AbstractMailSettingControl

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#Region "プロパティ"
    Public Property SystemDefault As SystemModelDefault

    Public Property Settings As Settings
#End Region

#Region "イベント"
    ''' <summary>
    ''' Puts the panel of the model into the dialog and loads the mail setting into it.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        If Me.SystemDefault.IsSupportedMulthSendAuthentication Then
            _mailControl = New MultiAuthenticationControl()
        Else
            _mailControl = New PopBeforeSmtpOnlyControl()
        End If
        _mailControl.SystemDefault = Me.SystemDefault
        _mailControl.Settings = Me.Settings
        _mailControl.MessageManager = Me.MessageManager
        ' The dialog takes the size of the panel, above the buttons and the status bar.
        Me.ClientSize = New Size(Math.Max(_mailControl.Width, Me.ClientSize.Width), _
                                 _mailControl.Height + Me.ButtonPanel.Height + Me.BasicStatusBar1.Height)
        _mailControl.Dock = DockStyle.Fill
        Me.ControlPanel.Controls.Add(_mailControl)
        _mailControl.Initialize()
    End Sub

    ''' <summary>
    ''' Checks the input; a failing check shows its message and keeps the dialog open.
    ''' </summary>
    Private Sub OkActionButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkActionButton.Click
        Try
            _mailControl.Check()
            _mailControl.Execute()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
#End Region

End Class
