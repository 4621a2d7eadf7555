Imports PSC.Framework.Attribute

''' <summary>
''' メッセージID
''' </summary>
Public Enum MessageID As Integer

#Region "情報メッセージ"

    ''起動完了
    <Value(Nothing)> M001 = 1
    ''フォルダ作成完了
    <Value(Nothing)> M002 = 2
    'ブート情報生成完了
    <Value(Nothing)> M003 = 3


#End Region

#Region "警告メッセージ"

    ''同ファイル存在警告
    <Value(Nothing)> M101 = 101
    ''同ファイル存在選択要請
    <Value(Nothing)> M102 = 102
    ''差分消去実行要請
    <Value(Nothing)> M103 = 103
    ''中断実行要請
    <Value(Nothing)> M104 = 104
    ''バージョンアップ実行要請
    <Value(Nothing)> M105 = 105

#End Region

#Region "エラーメッセージ"

    ''必須項目エラー
    <Value(Nothing)> M201 = 201
    ''値桁数エラー
    <Value(Nothing)> M202 = 202
    ''項目属性エラー
    <Value(Nothing)> M203 = 203
    'パスワードエラー
    <Value(Nothing)> M204 = 204
    'CIDエラー
    <Value(Nothing)> M205 = 205
    'PRBエラー
    <Value(Nothing)> M206 = 206
    ''更新失敗エラー
    <Value(Nothing)> M301 = 301

#End Region

#Region "ステータスメッセージ"

    ''' <summary>
    ''' Only these entries, 409 and 703–707 carry a Value string; all the others use Nothing. The
    ''' hundreds digit groups the entries, with 1xx for warnings and 4xx for status. Callers also
    ''' pass raw numbers such as 103, 701 and 702, so renumbering an entry breaks them.
    ''' </summary>
    <Value("Connect")> M401 = 401
    <Value("Backup")> M402 = 402
    <Value("Initialize")> M403 = 403
    <Value("Process")> M404 = 404
    <Value("Complete")> M405 = 405
    <Value("Failure")> M406 = 406
    ''' <summary>OS不問</summary>
    <Value(Nothing)> M407 = 407
    ''' <summary>フォルダ選択なしメッセージ</summary>
    <Value(Nothing)> M408 = 408
    ''' <summary>
    ''' This status entry carries a Value string even though it sits between entries that have none.
    ''' </summary>
    <Value("OK")> M409 = 409
    ''' <summary>ファイル削除メッセージ</summary>
    <Value(Nothing)> M410 = 410
    ''' <summary>バックアップファイル削除メッセージ</summary>
    <Value(Nothing)> M411 = 411
#End Region

#Region "例外メッセージ"

    ''' <summary>致命的エラー</summary>
    <Value(Nothing)> M501 = 501
    ''' <summary>ネットワークホスト名称取得失敗エラー</summary>
    <Value(Nothing)> M601 = 601
    ''' <summary>adb実行エラー</summary>
    <Value(Nothing)> M602 = 602
#End Region

#Region "メニュー"

#Region "バージョンアップファイル関係"

    ''' <summary> バージョンアップファイルフォルダ未入力 </summary>
    <Value(Nothing)> M701 = 701
    ''' <summary> バージョンフォルダ不整合エラー </summary>
    <Value(Nothing)> M702 = 702

#End Region

#Region "バージョン関係"

    ''' <summary> バージョンアップ不要 </summary>
    <Value("Unnecessary")> M703 = 703
    ''' <summary> 同じバージョン </summary>
    <Value("SameVersion")> M704 = 704
    ''' <summary> メインコントローラーバージョン相違メッセージ </summary>
    <Value("RomVersion")> M705 = 705
    ''' <summary> WEB版バージョン相違メッセージ </summary>
    <Value("WebVersion")> M706 = 706
    ''' <summary> 最新バージョンメッセージ </summary>
    <Value("TargetVersion")> M707 = 707

#End Region

#End Region

End Enum
