' Lets the user pick a folder holding a version-up package, and accepts it only after the folder
' passes validation. The path is held in FolderTextBox. Initialize clears it and disables OK.
' Browsing validates the chosen folder before copying it into the text box and enabling OK. OK
' validates the trimmed text again and closes with DialogResult.OK. Validation failures throw
' ApplicationException carrying message 701 or 702, and each handler catches and shows it, so the
' dialog stays open.
Imports PSC.Framework.Constant
Imports PSC.Framework.UI.Forms
Imports Midarel.Entity
Imports Midarel.IT.ApplicationSetting

Public Class UpgradeConfirmDialog
    Inherits BaseWindow

    ''' <summary>
    ''' バージョンアップファイル
    ''' </summary>
    Private ReadOnly _zipFileName As String = "versionup.zip"

    ''' <summary>
    ''' バージョンアップフォルダプロパティ
    ''' </summary>
    Public ReadOnly Property UpgradeDirectory() As String
        Get
            Return FolderTextBox.Text
        End Get
    End Property

    ''' <summary>
    ''' インスタンスを生成します。
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Browse ボタンクリックイベントハンドラー
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click

        Try

            ' If the user cancels, or CheckFolder throws, the text box and the OK button keep
            ' their previous state, because the assignments below are skipped.
            Using dialog As New FolderBrowserDialog
                '初期パスセット
                dialog.SelectedPath = FolderTextBox.Text

                'パスチェック
                If Not dialog.ShowDialog(Me) = DialogResult.OK Then
                    '中断
                    Exit Sub
                End If

                '選択パス
                Dim selectedPath As String = dialog.SelectedPath

                'パスを調べる
                CheckFolder(selectedPath)

                '選択フォルダ保存
                FolderTextBox.Text = dialog.SelectedPath

                'OKボタン活性化
                OkActionButton.Enabled = True
            End Using

            Exit Sub

        Catch appExcept As ApplicationException
            ' ApplicationException carries the validation messages from CheckFolder, while any
            ' other exception goes through ShowException.
            ShowApplicationException(appExcept)
        Catch e1 As Exception
            ShowException(e1)
        End Try

    End Sub

    ''' <summary>
    ''' OK ボタンクリックイベントハンドラー(バージョンアップフォルダの確認をし OKが設定されたように設定)
    ''' </summary>
    Private Sub OkActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkActionButton.Click

        Try

            'バージョンアップを許可するか
            Check()

            '成功時 OKが設定されている(ダイアログを消す)
            DialogResult = DialogResult.OK
            ' Reached only when Check did not throw, so the caller sees OK only for a folder that
            ' passed validation.
            Close()

            Exit Sub

        Catch appExcept As ApplicationException
            ShowApplicationException(appExcept)
        Catch e1 As Exception
            ShowException(e1)
        End Try

    End Sub

    ''' <summary>
    ''' 初期化処理を行います。
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        FolderTextBox.Text = String.Empty
        ' OK stays disabled until a browsed folder passes CheckFolder.
        OkActionButton.Enabled = False

    End Sub

    ''' <summary>
    ''' 入力されたフォルダの確認をします。
    ''' </summary>
    Private Sub Check()

        '指定したフォルダの確認
        Dim path As String = FolderTextBox.Text.Trim
        ' An empty path gives 701. A missing folder, a missing versionup.zip, or a zip without
        ' version.txt all give 702. For example, an existing folder whose zip lacks version.txt
        ' fails with 702.
        CheckFolder(path)

    End Sub

    ''' <summary>
    ''' 指定したフォルダの確認をします。
    ''' </summary>
    ''' <param name="path">対象パス</param>
    Private Sub CheckFolder(ByVal path As String)

        'Null
        If String.IsNullOrEmpty(path) Then Throw New ApplicationException(MessageManager.GetMessage(701))
        'フォダチェック
        If Not System.IO.Directory.Exists(path) Then Throw New ApplicationException(MessageManager.GetMessage(702))

        'パッケージファイル
        Dim packagePath As String = System.IO.Path.Combine(path, _zipFileName)
        'ファイルの存在チェック
        If Not System.IO.File.Exists(packagePath) Then Throw New ApplicationException(MessageManager.GetMessage(702))

        '該当ファイル内に必要なファイルがあるか
        Using zip As New ZipStream(packagePath)
            'バージョンファイルの確認
            If Not zip.Exists("version.txt") Then Throw New ApplicationException(MessageManager.GetMessage(702))
        End Using

    End Sub

End Class
