' Edits the POP-before-SMTP part of the mail settings. Initialize copies the POP3 server values
' from Settings.MailSetting into the controls, Check validates them, and Execute writes them back.
' Each change handler calls OnEdited so the hosting form learns that something was edited. Check
' reports the first invalid field by focusing it and throwing an ApplicationException with a
' MessageManager text. Execute does no validation of its own.
Imports PSC.Framework.Globalization
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.SFC.Utility
Imports System.Net

Namespace UI.Forms.Control
Public Class PopBeforeSmtpOnlyControl
    Inherits AbstractMailSettingControl

    Private Sub PopBeforeSmtpCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PopBeforeSmtpCheckBox.CheckedChanged
        ' Disabling the group box greys out every POP server field while the feature is off.
        PopServerGroupBox.Enabled = PopBeforeSmtpCheckBox.Checked
        OnEdited(EventArgs.Empty)

    End Sub
    ''' <summary>
    ''' ポート番号チェックボックス Checkedchanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PopPortNumberCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PopPortNumberCheckBox.CheckedChanged
        PopPortNumberNumericUpDown.Enabled = PopPortNumberCheckBox.Checked
        ' With customization off, the port is forced back to the default POP3 port, so a custom
        ' value never lingers in a disabled box.
        If PopPortNumberNumericUpDown.Enabled = False Then
            PopPortNumberNumericUpDown.Value = SystemDefault.DefaultPop3Port
        End If
        OnEdited(EventArgs.Empty)
    End Sub


    Private Sub IpAddressTextBox_FieldChanged(ByVal sender As Object, ByVal e As NetworkBoxFieldChangedEventArgs) Handles PopIpAddressTextBox.FieldChanged
        OnEdited(EventArgs.Empty)
    End Sub

    Private Sub PortNumberNumericUpDown_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopPortNumberNumericUpDown.TextChanged
        'ポート番号が空にならないように修正
        If String.IsNullOrEmpty(PopPortNumberNumericUpDown.Text) Then
            ' Clearing the text would leave no visible port. Writing Minimum back raises
            ' TextChanged once more, but the text is then non-empty, so the recursion stops there.
            PopPortNumberNumericUpDown.Text = PopPortNumberNumericUpDown.Minimum.ToString()
        End If
    End Sub

    Private Sub Setting_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        PopUserIdTextBox.TextChanged, _
        PopPasswordTextBox.TextChanged
        OnEdited(System.EventArgs.Empty)
    End Sub
    Private Sub Setting_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        PopPortNumberNumericUpDown.ValueChanged
        OnEdited(System.EventArgs.Empty)
    End Sub
     
    Public Overrides Sub Initialize()
        PopIpAddressTextBox.Text = Settings.MailSetting.Pop3Server.IPAddress
        PopPortNumberNumericUpDown.Value = Settings.MailSetting.Pop3Server.PortNumber
        PopPortNumberCheckBox.Checked = Settings.MailSetting.Pop3Server.PortNumberCustomize
        PopUserIdTextBox.Text = Settings.MailSetting.Pop3Server.UserID
        PopPasswordTextBox.Text = Settings.MailSetting.Pop3Server.Password
        PopBeforeSmtpCheckBox.Checked = Settings.MailSetting.PopBeforeSmtpCheck
        ' Setting Checked raises CheckedChanged only when the value actually changes. The enabled
        ' states are therefore set directly here rather than left to the handlers.
        PopServerGroupBox.Enabled = PopBeforeSmtpCheckBox.Checked
        PopPortNumberNumericUpDown.Enabled = PopPortNumberCheckBox.Checked
        ' Follows the same default-port rule as the port checkbox handler.
        If PopPortNumberCheckBox.Checked = False Then
            PopPortNumberNumericUpDown.Value = SystemDefault.DefaultPop3Port
        End If
    End Sub

    Public Overrides Sub Check()
        ' No field is validated while POP-before-SMTP is off, so stale or empty values pass.
        If PopBeforeSmtpCheckBox.Checked Then

            Dim ipStr As String = PopIpAddressTextBox.Text

            '///////////////////////////////////////////////
            ' 内容 : IPアドレスの検査方法修正
            Dim outAddress As IPAddress = Nothing
            ' TryParse accepts IPv4 or IPv6 literals only. A host name such as "mail" fails here.
            If IPAddress.TryParse(ipStr, outAddress) = False Then
                PopIpAddressTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(701))
            End If

            ' The user ID must first be non-empty and then free of any character in
            ' SystemDefault.ExclusionString for the current Settings.SystemType.
            If String.IsNullOrEmpty(PopUserIdTextBox.Text) Then
                PopUserIdTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(702))
            End If
            '///////////////////////////////////////////////////
            ' 内容 : ユーザIDの入力チェック修正
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, PopUserIdTextBox.Text, Settings.SystemType) Then
                PopUserIdTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(711))
            End If

            ' The password follows the same two rules as the user ID. Message 711 is shared by
            ' both exclusion-character failures.
            If String.IsNullOrEmpty(PopPasswordTextBox.Text) Then
                PopPasswordTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(703))
            End If


            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' 内容 : パスワードの入力チェック修正
            If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, PopPasswordTextBox.Text, Settings.SystemType) Then
                PopPasswordTextBox.Focus()
                Throw New ApplicationException(MessageManager.GetMessage(711))
            End If

        End If
    End Sub

    Public Overrides Sub Execute()
        ' The flag is always saved, but the server fields are written only when enabled. Turning
        ' the feature off therefore keeps the previously stored server values.
        Settings.MailSetting.PopBeforeSmtpCheck = PopBeforeSmtpCheckBox.Checked
        If PopBeforeSmtpCheckBox.Checked Then
            Settings.MailSetting.Pop3Server.IPAddress = PopIpAddressTextBox.Text
            ' NumericUpDown.Value is Decimal, so it is converted to the Integer the setting holds.
            Settings.MailSetting.Pop3Server.PortNumber = CInt(PopPortNumberNumericUpDown.Value)
            Settings.MailSetting.Pop3Server.PortNumberCustomize = PopPortNumberCheckBox.Checked
            Settings.MailSetting.Pop3Server.UserID = PopUserIdTextBox.Text
            Settings.MailSetting.Pop3Server.Password = PopPasswordTextBox.Text
        End If

    End Sub

End Class
End Namespace
