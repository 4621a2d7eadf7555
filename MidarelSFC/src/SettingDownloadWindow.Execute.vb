Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Partial Class SettingDownloadWindow

    ''' <summary>
    ''' Status codes of OperationController's setting download (Accepted = started, Completed,
    ''' Error = failed with the exception). No step raises Connected or Disconnected.
    ''' </summary>
    Private Enum EventTypeKind
        Accepted = 24
        Completed = 25
        [Error] = 26
        Connected = 27
        Disconnected = 28
    End Enum

    ''' <summary>
    ''' Downloads the setting file of the controller at the address entered into the download
    ''' folder; StatusChanged reads it when the job completes and closes the window with OK.
    ''' </summary>
    Private Sub Execute()

        Dim model As CorrespondenceModel = CType(Me.TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
        Dim modelManager As New SystemModelDefaultManager
        Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)

        Dim server As New ServerEntity(model.ModelName)
        server.Address = Me.IpAddressNetworkBox.Text
        server.SystemType = model.SystemType
        server.ServerType = model.TargetServerType
        server.SetParameter("SystemDefault", modelDefault)
        server.SetParameter("IsSecretMode", Me.IsSecretMode)

        Using dialog As New DownloadProgressDialog()
            Dim controller As New OperationController()
            controller.SynchronizingObject = Me
            ' The command manager reports the end of the run (which closes the dialog) only with a "Complete" text.
            controller.Messages("Complete") = Me.MessageManager.GetMessage(1903)
            AddHandler controller.StatusChanged, AddressOf StatusChanged
            AddHandler controller.ProcessStateChanged, AddressOf dialog.ProcessStateChanged
            AddHandler controller.ProgressChanged, AddressOf dialog.ProgressChanged

            controller.BeginSettingDownload(Me.DownloadFolderTextBox.Text, server)

            dialog.ShowDialog(Me)
        End Using

    End Sub

End Class
