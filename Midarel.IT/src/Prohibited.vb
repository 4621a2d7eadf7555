''' <summary>操作禁止情報を表します。</summary>
Public Enum Prohibited
	''' <summary>常時禁止</summary>
	Fixed

	''' <summary>日報／月報作成時禁止</summary>
	DailyReport
End Enum
