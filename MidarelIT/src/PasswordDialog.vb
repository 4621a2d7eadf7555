''' <summary>
''' Asks for a password. OK compares the text with one fixed string and sets DialogResult to OK only
''' on a match; otherwise it shows the error in a message box.
''' </summary>
Public Class PasswordDialog
    Inherits BaseWindow

#Region " Constractor "

    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

#Region " Buisiness Logic "

    Private Sub OkActionButton_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles OkActionButton.Click

        Try

            Check()

            DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As ApplicationException

            ShowApplicationException(ex)

        Catch ex As Exception

            ShowException(ex)

        Finally
            ' Runs after the message box too, so a wrong entry closes the dialog and returns
            ' Cancel rather than letting the user try again.
            Close()
        End Try

    End Sub

    Private Sub Check()

        If (String.IsNullOrEmpty(PasswordTextBox.Text)) OrElse Not (String.Equals(PasswordTextBox.Text, "PASSWORD_PLACEHOLDER")) Then
            Throw New ApplicationException(MessageManager.GetMessage(1601))
        End If

    End Sub

#End Region

End Class
