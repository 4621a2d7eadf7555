''' <summary>
''' OK starts disabled and follows the acknowledgement box. Cancel is the form's CancelButton, and
''' the close box is off.
''' </summary>
Public Class WarningDialog
    Inherits BaseWindow

    ''' <summary>
    ''' 表示するメッセージのｎｏ
    ''' </summary>
    Private _messageNo As Integer = 103

    ''' <summary>
    ''' メッセージ設定プロパティ
    ''' </summary>
    ''' <value>表示するメッセージのｎｏ</value>
    Public WriteOnly Property MessageNo() As Integer
        Set(ByVal value As Integer)
            ' This only has an effect if set before Initialize, which reads it once. The default
            ' is 103.
            _messageNo = value
        End Set
    End Property

    ''' <summary>
    ''' 差分消去オプションを使用するか
    ''' </summary>
    Public WriteOnly Property UseDeleteCheckBox() As Boolean
        Set(ByVal value As Boolean)
            ' The delete box starts hidden. While it is hidden, IsDelete stays False.
            DeleteCheckBox.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' 差分消去オプションを使用するか
    ''' </summary>
    Public ReadOnly Property IsDelete() As Boolean
        Get
            ' This mirrors the delete box through its CheckedChanged handler.
            Return _isIndentDelete
        End Get
    End Property

    ''' <summary>
    ''' インデント消去choice
    ''' </summary>
    Private _isIndentDelete As Boolean = False

    ''' <summary>
    ''' インスタンスを生成します。
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 警告メッセージ 確認チェック変更時 OKの activeを設定
    ''' </summary>
    Private Sub MessageCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageCheckBox.CheckedChanged

        'チェック状態に応じてOKボタン有効化
        WarningOkButton.Enabled = MessageCheckBox.Checked

    End Sub

    ''' <summary>
    ''' インデント ファイル削除チェック時の処理
    ''' </summary>
    Private Sub DeleteCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteCheckBox.CheckedChanged

        '削除フラグ変更
        _isIndentDelete = DeleteCheckBox.Checked

    End Sub

    ''' <summary>
    ''' 初期化処理を行います。
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        'メッセージ番号に対応するメッセージを表示
        MessageRichTextBox.Text = Me.MessageManager.GetMessage(_messageNo)

    End Sub

End Class
