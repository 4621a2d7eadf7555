''' <summary>
''' Values are implicit from 0, so new members belong at the end.
''' </summary>
Public Enum Operation
	'初期化
	Initialize
	'設定
	Setting
	Truncate
	'アップデート
	Update
	'バックアップ
	Backup
	'リストア
	Restore
	'ダウンロード
	Download
	'ファイル指定ダウンロード
	DownloadSpecificFile
End Enum
