''' <summary>接続メソッドを表します。</summary>
<Flags()> _
Public Enum ConnectionMethodType
	''' <summary>なし</summary>
	None
	''' <summary>FTP</summary>
	FTP = 1
	''' <summary>Telnet</summary>
	Telnet = 2
End Enum
