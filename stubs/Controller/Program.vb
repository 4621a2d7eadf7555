' Stand-in for the building controller that MidarelIT and MidarelSFC talk to: this console program
' answers what no Debian package does, the Telnet console of the scripts (Midarel.IT's CommandManager's
' Telnet and Internal telnet steps, the programs' FrameworkTelnetClient) and the multicast
' address search of MidarelSFC (MulticastSearcher). vsftpd, configured and started by start.sh,
' serves the same folder by FTP. It is a plain stand-in, not a rebuilt controller: it reads the
' folder that plays the controller's disk and answers prompts, nothing more.
Imports System.Net
Imports System.Threading

Module Program

	''' <summary>
	''' Options, all "--name value": --disk (the controller's disk folder, required), --address
	''' (127.0.0.1), --telnet-port (23), --user (empty: the console asks for the password only),
	''' --password, --prompt ("controller# "), --reboot-seconds (5), --search-model (the model name of
	''' the second search reply, empty: none).
	''' </summary>
	Function Main(ByVal args As String()) As Integer
		Dim options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
			{"address", "127.0.0.1"}, {"telnet-port", "23"}, {"user", ""}, {"password", "controller"},
			{"prompt", "controller# "}, {"reboot-seconds", "5"}, {"search-model", ""}}
		For i As Integer = 0 To args.Length - 2 Step 2
			options(args(i).TrimStart("-"c)) = args(i + 1)
		Next
		If Not options.ContainsKey("disk") OrElse Not IO.Directory.Exists(options("disk")) Then
			Console.Error.WriteLine("usage: ControllerStandIn.exe --disk <folder> [--address a] [--telnet-port n] [--user u] [--password p] [--prompt s] [--reboot-seconds n] [--search-model m]")
			Return 2
		End If

		Dim disk As New ControllerDisk(options("disk"))
		Dim address As IPAddress = IPAddress.Parse(options("address"))
		Dim telnet As New TelnetService(address, Integer.Parse(options("telnet-port")), disk,
		                                options("user"), options("password"), options("prompt"),
		                                Integer.Parse(options("reboot-seconds")))
		telnet.Start()
		Dim search As New SearchResponder(address, disk, options("search-model"))
		search.Start()
		Console.WriteLine("telnet {0}:{1}, address search {2}:{3}, disk {4}", address, options("telnet-port"),
		                  SearchResponder.Group, SearchResponder.Port, disk.Root)
		Thread.Sleep(Timeout.Infinite)
		Return 0
	End Function

End Module
