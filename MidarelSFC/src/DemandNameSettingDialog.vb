Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility

''' <summary>
''' 請求先名の入力ダイアログ (TenantSettingDialog: add and edit of a billing destination). OK
''' closes it only with a name that is not empty and holds no character the model excludes.
''' </summary>
Public Class DemandNameSettingDialog
    Inherits BaseWindow

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#Region "プロパティ"
    Public Property SystemDefault As SystemModelDefault

    ''' <summary>The name shown when the dialog opens and, after OK, the name entered.</summary>
    Public Property DemandName As String
        Get
            Return Me.DemandNameTextBox.Text
        End Get
        Set(ByVal value As String)
            Me.DemandNameTextBox.Text = value
        End Set
    End Property
#End Region

#Region "イベント"
    Private Sub OkActionButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkActionButton.Click
        Try
            Dim name As String = Me.DemandNameTextBox.Text
            If String.IsNullOrEmpty(name) Then
                Me.DemandNameTextBox.Focus()
                Throw New ApplicationException(Me.MessageManager.GetMessage(238, Me.DemandNameLabel.Text))
            End If
            If StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, name, Me.SystemDefault.SystemType) Then
                Me.DemandNameTextBox.Focus()
                Throw New ApplicationException(Me.MessageManager.GetMessage(208, Me.DemandNameLabel.Text))
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
#End Region

End Class
