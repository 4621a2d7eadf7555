Imports PSC.Framework.Attribute

''' <summary>Truncateに必要なグループを指定します。</summary>
<Flags()> Public Enum TruncateGroup
	''' <summary>(NONE)</summary>
	<ValueAttribute(Nothing)> _
	None

	''' <summary>設定</summary>
	<ValueAttribute("truncate_setting")> _
	Setting = 1

	''' <summary>スケジュール</summary>
	<ValueAttribute("truncate_schedule")> _
	Schedule = 2

	''' <summary>アラーム</summary>
	<ValueAttribute("truncate_alarm")> _
	Alarm = 4

	''' <summary>帳票</summary>
	<ValueAttribute("truncate_report")> _
	Report = 8

	''' <summary>アップデート</summary>
	<ValueAttribute("truncate_update")> _
	Update = 16

	''' <summary>トレンド</summary>
	<ValueAttribute("truncate_trend")> _
	Trend = 32

	''' <summary>ヒストリー</summary>
	<ValueAttribute("truncate_history")> _
	History = 64

	''' <summary>アイコン</summary>
	<ValueAttribute("truncate_icon")> _
	Icon = 128

	''' <summary>リストア</summary>
	<ValueAttribute("truncate_restore")> _
	Restore = 256

	''' <summary>その他</summary>
	''' <remarks>CAN, IBC, DPF(#283)</remarks>
	<ValueAttribute("truncate_other")> _
	Other = 1024

	''' <summary>version.xml以外のすべてのファイルたちwwwrootとWebServerのClassesDir</summary>
	<ValueAttribute("truncate_layout")> _
	Layout = 2048

	''' <summary>location.txt</summary>
	<ValueAttribute("truncate_position")> _
	Position = 4096

	''' <summary>ROM管理設定時制御機器バックアップ</summary>
	<ValueAttribute("truncate_controller_backup")> _
	ControllerBackup = 8192

	''' <summary>The ITZ initialize of everything, hard disk included (a name handed on as a parameter).</summary>
	<ValueAttribute(Nothing)> _
	All = 16384

	''' <summary>The ITZ initialize of the ITZ data only (a name handed on as a parameter).</summary>
	<ValueAttribute(Nothing)> _
	ITZOnly = 32768
End Enum
