' Stand-in for the controller's own storage: the folder that plays its disk (the same folder vsftpd
' serves). The console reads its answers from here, so what an upload changes shows in the answers.

''' <summary>
''' Paths are the controller's, "/" separated and rooted at the disk folder.
''' </summary>
Public Class ControllerDisk

	''' <summary>ROM version lines, e.g. "&lt;VERSION&gt; 1.00" (MidarelIT's ProxyInvoker get_rom_version).</summary>
	Public Const RomVersionFile As String = "/etc/rom_version"

	''' <summary>Interface settings, lines NAME=value (MidarelSFC's ProxyInvoker ifcfg-eth0).</summary>
	Public Const InterfaceFile As String = "/etc/ifcfg-eth0"

	Private ReadOnly _root As String

	Public Sub New(ByVal root As String)
		_root = IO.Path.GetFullPath(root)
	End Sub

	Public ReadOnly Property Root As String
		Get
			Return _root
		End Get
	End Property

	''' <summary>The local file of a controller path, or Nothing when no such file exists.</summary>
	Public Function GetFile(ByVal path As String) As String
		Dim file As String = IO.Path.Combine(_root, path.TrimStart("/"c))
		If IO.File.Exists(file) Then
			Return file
		End If
		Return Nothing
	End Function

	''' <summary>A value of the interface file, or the fallback when the file or the name is missing.</summary>
	Public Function GetInterfaceValue(ByVal name As String, ByVal fallback As String) As String
		Dim file As String = GetFile(InterfaceFile)
		If file Is Nothing Then
			Return fallback
		End If
		For Each line As String In IO.File.ReadAllLines(file)
			Dim pair As String() = line.Split("="c)
			If pair.Length = 2 AndAlso String.Equals(pair(0).Trim(), name, StringComparison.OrdinalIgnoreCase) Then
				Return pair(1).Trim().Trim(""""c)
			End If
		Next
		Return fallback
	End Function

End Class
