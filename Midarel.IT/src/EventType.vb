''' <summary>コントローライベントの種類を表します。</summary>
''' <remarks>
''' プログレスバーの前進やコントローラからのバックアップ可否などの
''' イベントの種類を定義しています。
''' </remarks>
Public Enum EventType
	'スレッド初期化
	InitializeStart
	''' <summary>
	''' Each phase runs Start, Success, Failure. Values are implicit, so inserting a member shifts
	''' every later value.
	''' </summary>
	InitializeSuccess
	InitializeFailure

	'設定
	SettingStart
	SettingSuccess
	SettingFailure

	'Truncate
	TruncateStart
	TruncateSuccess
	TruncateFailure

	'アップデート
	UpdateStart
	UpdateSuccess
	UpdateFailure

	'バックアップ
	BackupStart
	BackupSuccess
	BackupFailure

	'リストア
	RestoreStart
	RestoreSuccess
	RestoreFailure

	'キャンセル可能
	CancelableOperationStart
	''' <summary>
	''' Cancelable operations report Complete only, with no Failure.
	''' </summary>
	CancelableOperationComplete

	'転送完了サイズ
	UpdateTotalSize

	'traffic通信量更新
	UpdateTraffic

	'ダウンロード
	DownloadStart
	DownloadSuccess
	DownloadFailure

End Enum
