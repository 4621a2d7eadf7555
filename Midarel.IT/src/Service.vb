''' <summary>対応しているサービスを表します。</summary>
Public Enum Service
	''' <summary>接続確認用</summary>
	Echo
	''' <summary>
	''' Ftp and Telnet take the implicit values 1 and 2, following Echo's 0.
	''' </summary>
	Ftp
	Telnet
End Enum
