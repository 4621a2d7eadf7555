' Lets the user choose how outgoing mail is authenticated and edit the POP credentials and POP
' server details used for it. Initialize copies Settings.MailSetting into the controls, Check
' validates the input, and Execute writes it back. Every edit handler raises OnEdited so the
' hosting form learns of changes. Check decides what to validate from the Enabled state of the two
' tab pages, and only the authentication-selection handler sets that state, so the selection must
' have been applied before Check runs.
Imports Midarel.SFC.Utility

Namespace UI.Forms.Control
''' <summary>
''' 複数の認証方法に対応するコントロール
''' </summary>
Partial Public Class MultiAuthenticationControl
    Inherits AbstractMailSettingControl


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

#Region "イベントハンドラ"
    ''' <summary>
    ''' 認証方式選択変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub SendAuthenticationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendAuthenticationComboBox.SelectedIndexChanged
        ' Keeps the tab pages and credential group consistent with the chosen method and brings
        ' the matching tab to the front.
        Dim sendAuthentication As SendAuthenticationMethod

        ' SelectedValue can be Nothing or a non-integer object while the combo box has no
        ' selection, and the enum cast below would fail on it, so the handler leaves everything
        ' unchanged.
        If TypeOf Me.SendAuthenticationComboBox.SelectedValue Is Integer = False Then
            Exit Sub
        End If

        sendAuthentication = CType(Me.SendAuthenticationComboBox.SelectedValue, SendAuthenticationMethod)

        ' The shared user ID and password are needed by both POP-before-SMTP and SMTP AUTH, so the
        ' group is disabled only for None.
        Me.UserAuthenticationGroupBox.Enabled = (sendAuthentication <> SendAuthenticationMethod.None)

        ' Each method's page is enabled only while that method is selected, so with None both
        ' pages end up disabled and Check skips all validation.
        If sendAuthentication = SendAuthenticationMethod.PopBeforeSmtp Then
            Me.ServerSettingTabControl.SelectedTab = Me.PopBeforeSmtpTabPage
            Me.PopBeforeSmtpTabPage.Enabled = True

        Else
            Me.PopBeforeSmtpTabPage.Enabled = False
        End If

        If sendAuthentication = SendAuthenticationMethod.SmtpAuth Then
            Me.ServerSettingTabControl.SelectedTab = Me.SmtpAuthenticationTabPage
            Me.SmtpAuthenticationTabPage.Enabled = True
        Else
            Me.SmtpAuthenticationTabPage.Enabled = False
        End If


        ' Raised after the enabled states are updated, so a listener sees the new layout.
        Me.OnEdited(EventArgs.Empty)
    End Sub


    ''' <summary>
    ''' POPサーバ　IPアドレス変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub PopIpAddressTextBox_FieldChanged(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs) Handles PopIpAddressTextBox.FieldChanged
        ' Any change to any field of the address box counts as an edit.
        OnEdited(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' POPサーバ　ポート番号変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub PopPortNumberNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopPortNumberNumericUpDown.ValueChanged
        OnEdited(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' POPサーバ　ポート番号の変更チェックボックス状態変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub PopPortNumberCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopPortNumberCheckBox.CheckedChanged
        ' An unchecked box means the default port is used, so the value is reset rather than left
        ' at a custom number. For example, unchecking after typing a custom port puts
        ' SystemDefault.DefaultPop3Port back, and Execute then stores that default.
        Me.PopPortNumberNumericUpDown.Enabled = Me.PopPortNumberCheckBox.Checked

        If Not Me.PopPortNumberNumericUpDown.Enabled Then
            Me.PopPortNumberNumericUpDown.Value = CDec(SystemDefault.DefaultPop3Port)

        End If
        Me.OnEdited(EventArgs.Empty)

    End Sub


    ''' <summary>
    ''' POPサーバ・SMTP認証　テキストボックス編集時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub Setting_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
       PopUserIdTextBox.TextChanged, PopPasswordTextBox.TextChanged

        OnEdited(EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' POPサーバ・SMTP認証　チェックボックス編集時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub Setting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        ApopCheckBox.CheckedChanged

        OnEdited(EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' POPサーバ・SMTP認証　コンボボックス選択変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの生起元</param>
    ''' <param name="e">イベントの詳細データ</param>
    Private Sub Setting_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        SmtpAuthenticationComboBox.SelectedIndexChanged, PopConnectionSecurityComboBox.SelectedIndexChanged

        OnEdited(EventArgs.Empty)

    End Sub

#End Region

#Region "メソッド"
    ''' <summary>
    ''' フィールドを初期化する
    ''' </summary>
    Public Overrides Sub Initialize()
        ' Combo box values are integers, which is also what the selection handler's type guard
        ' expects.
        Me.SendAuthenticationComboBox.SelectedValue = Convert.ToInt32(Settings.MailSetting.SendAuthentication)

        PopUserIdTextBox.Text = Settings.MailSetting.Pop3Server.UserID
        PopPasswordTextBox.Text = Settings.MailSetting.Pop3Server.Password

        PopIpAddressTextBox.Text = Settings.MailSetting.Pop3Server.IPAddress
        PopPortNumberNumericUpDown.Value = CDec(Settings.MailSetting.Pop3Server.PortNumber)
        PopPortNumberCheckBox.Checked = Settings.MailSetting.Pop3Server.PortNumberCustomize

        ApopCheckBox.Checked = (Settings.MailSetting.Pop3Server.Authentication = PopAuthenticationMethod.Apop)
        Me.PopConnectionSecurityComboBox.SelectedValue = Convert.ToInt32(Settings.MailSetting.Pop3Server.UseConnectionSecurity)

        Me.SmtpAuthenticationComboBox.SelectedValue = Convert.ToInt32(Settings.MailSetting.SmtpServer.Authentication)

        ' Applies the same port rule as the checkbox handler directly, so the state is right
        ' whether or not setting Checked above raised CheckedChanged.
        PopPortNumberNumericUpDown.Enabled = PopPortNumberCheckBox.Checked

        If Not PopPortNumberCheckBox.Checked Then
            PopPortNumberNumericUpDown.Value = CDec(SystemDefault.DefaultPop3Port)
        End If

    End Sub

    ''' <summary>
    ''' 入力チェックを行う
    ''' </summary>
    Public Overrides Sub Check()
        ' Fields are checked in a fixed order: empty user ID, invalid characters in the user ID,
        ' empty password, then invalid characters in the password. The first failure moves focus
        ' to its box and throws, so the caller sees only one problem at a time.
        If Me.PopBeforeSmtpTabPage.Enabled OrElse Me.SmtpAuthenticationTabPage.Enabled Then
            If String.IsNullOrEmpty(PopUserIdTextBox.Text) Then
                PopUserIdTextBox.Focus()
                Throw New System.ApplicationException(MessageManager.GetMessage(702))
            End If
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, PopUserIdTextBox.Text, Settings.SystemType) Then
                PopUserIdTextBox.Focus()
                Throw New System.ApplicationException(MessageManager.GetMessage(711))
            End If
            If String.IsNullOrEmpty(PopPasswordTextBox.Text) Then
                PopPasswordTextBox.Focus()
                Throw New System.ApplicationException(MessageManager.GetMessage(703))
            End If
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, PopPasswordTextBox.Text, Settings.SystemType) Then
                PopPasswordTextBox.Focus()
                Throw New System.ApplicationException(MessageManager.GetMessage(711))
            End If
        End If


        ' Only POP-before-SMTP needs the POP server address, and it must parse as an IP address
        ' literal, so a host name is rejected.
        If Me.PopBeforeSmtpTabPage.Enabled Then
            Dim serverNameAddress As String
            Dim parsedAddress As System.Net.IPAddress = Nothing
            serverNameAddress = PopIpAddressTextBox.Text

            If Not System.Net.IPAddress.TryParse(serverNameAddress, parsedAddress) Then
                PopIpAddressTextBox.Focus()
                Throw New System.ApplicationException(MessageManager.GetMessage(701))
            End If
        End If
    End Sub

    ''' <summary>
    ''' オブジェクトの内容をEntityに反映する
    ''' </summary>
    Public Overrides Sub Execute()
        ' Expects Check to have passed. Reads the method from the combo box and then branches on
        ' the stored value.
        Settings.MailSetting.SendAuthentication = CType(Me.SendAuthenticationComboBox.SelectedValue, SendAuthenticationMethod)
        ' With None the credentials already in the settings are kept rather than cleared.
        If Settings.MailSetting.SendAuthentication <> SendAuthenticationMethod.None Then
            Settings.MailSetting.Pop3Server.UserID = PopUserIdTextBox.Text
            Settings.MailSetting.Pop3Server.Password = PopPasswordTextBox.Text
        End If
        ' POP server fields are saved only for POP-before-SMTP, and the SMTP method only for SMTP
        ' AUTH. Settings for the method not in use keep their earlier values.
        Select Case Settings.MailSetting.SendAuthentication
            Case SendAuthenticationMethod.PopBeforeSmtp
                Settings.MailSetting.Pop3Server.IPAddress = PopIpAddressTextBox.Text
                Settings.MailSetting.Pop3Server.PortNumber = Convert.ToInt32(PopPortNumberNumericUpDown.Value)
                Settings.MailSetting.Pop3Server.PortNumberCustomize = PopPortNumberCheckBox.Checked
                ' The checkbox maps onto two values: checked gives Apop and unchecked gives Pop.
                Settings.MailSetting.Pop3Server.Authentication = If(ApopCheckBox.Checked, PopAuthenticationMethod.Apop, PopAuthenticationMethod.Pop)
                Settings.MailSetting.Pop3Server.UseConnectionSecurity = DirectCast(PopConnectionSecurityComboBox.SelectedValue, MailServerConnectionSecurity)

            Case SendAuthenticationMethod.SmtpAuth
                Settings.MailSetting.SmtpServer.Authentication = CType(Me.SmtpAuthenticationComboBox.SelectedValue, SmtpAuthenticationMethod)

        End Select
    End Sub

#End Region

End Class
End Namespace
