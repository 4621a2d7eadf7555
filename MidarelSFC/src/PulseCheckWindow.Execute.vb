Imports System.IO
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Partial Class PulseCheckWindow

    ''' <summary>
    ''' Status codes of OperationController's pulse download (Started, Completed, Failure with the
    ''' exception). No step raises Disconnected.
    ''' </summary>
    Private Enum StatusEventTypes
        Started = 21
        Completed = 22
        Failure = 23
        Disconnected = 28
    End Enum

    ''' <summary>
    ''' One collection: the pulse files of the controller at the address entered are downloaded
    ''' into a work folder and read into the pulse list by the job; StatusChanged then shows and
    ''' records them and re-arms the timer.
    ''' </summary>
    Private Sub Execute()

        Me.GetDataTimer.Stop()

        Dim manager As New SystemModelDefaultManager
        Dim modelDefault As SystemModelDefault = manager.GetSystemModelDefault(_systemType, _systemModelNo, True)

        If String.IsNullOrEmpty(_workDirectory) Then
            _workDirectory = Path.Combine(Path.GetTempPath(), String.Format("{0}_pulse", Application.ProductName))
        End If
        If Directory.Exists(_workDirectory) Then Directory.Delete(_workDirectory, True)
        Directory.CreateDirectory(_workDirectory)

        Dim server As New ServerEntity()
        server.Address = Me.IpAddressNetworkBox.Text
        server.Netmask = Me.SubnetNetworkBox.Text
        server.Gateway = Me.GatewayNetworkBox.Text
        server.SystemType = _systemType
        server.ServerType = _serverType
        server.SetParameter("SystemDefault", modelDefault)

        ' The script's read_download_file step fills the pulse list (state 1) from the downloaded
        ' WHM files and moves the definition folder under the result file's folder (state 2); once
        ' the list holds the channels (state 0), only their present values are read.
        server.State = New Object() {_pulseCheckList.Count > 0, _pulseCheckList, Path.GetDirectoryName(_outputPath)}

        Dim controller As New OperationController()
        controller.SynchronizingObject = Me
        AddHandler controller.StatusChanged, AddressOf StatusChanged

        controller.BeginPulseDownload(_workDirectory, server)

    End Sub

End Class
