Imports System.IO
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Partial Class UploadWindow

    ''' <summary>
    ''' Status codes that StatusChanged handles. ErrorFileUpload and ErrorFileDownload are the
    ''' failure codes of OperationController's upload and setting download; nothing in the
    ''' program raises ErrorFileRemove.
    ''' </summary>
    Private Enum EventTypes
        ErrorFileUpload = 20
        ErrorFileDownload = 26
        ErrorFileRemove = 27
    End Enum

    ''' <summary>
    ''' Uploads the files of the folder to the controller at the address entered: the job runs on
    ''' OperationController (BACnet systems through its BACnet upload) while the progress dialog
    ''' is shown; the dialog closes when the job stops or fails.
    ''' </summary>
    Private Sub Execute()

        Dim model As CorrespondenceModel = CType(Me.TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)
        Dim modelManager As New SystemModelDefaultManager
        Dim modelDefault As SystemModelDefault = modelManager.GetSystemModelDefault(model.SystemType, model.No, True)

        ' The added files are logged before they are sent.
        Me.OutputLogs()

        Dim server As New ServerEntity(model.ModelName)
        server.Address = Me.IpAddressNetworkBox.Text
        server.Netmask = Me.SubnetNetworkBox.Text
        server.Gateway = Me.GatewayNetworkBox.Text
        server.SystemType = model.SystemType
        server.ServerType = model.TargetServerType
        server.SetParameter("SystemDefault", modelDefault)
        server.SetParameter("SettingFilePath", If(Me.FileSaveCheckBox.Enabled AndAlso Me.FileSaveCheckBox.Checked, Me.DataFileTextBox.Text, String.Empty))
        server.SetParameter("AdditionalFiles", _addFileList.ConvertAll(Function(info) info.FullName))
        server.SetParameter("IsSecretMode", Me.IsSecretMode)
        server.SetParameter("IsDetailSettingMode", model.DefaultSetting.DetailSettingMode)

        Using dialog As New UploadProgressDialog()
            Dim controller As New OperationController()
            controller.SynchronizingObject = Me
            ' The command manager reports the end of the run (the dialog's 1505) only with a "Complete" text.
            controller.Messages("Complete") = Me.MessageManager.GetMessage(1505)
            AddHandler controller.StatusChanged, AddressOf StatusChanged
            AddHandler controller.ProcessStateChanged, AddressOf dialog.ProcessStateChanged
            AddHandler controller.ProgressChanged, AddressOf dialog.ProgressChanged

            If model.SystemType = SystemTypes.BACnet Then
                ' The BACnet upload (upload_bac_setting) sends the added files it finds in State(0).
                server.State = New Object() {_addFileList}
                controller.BeginUploadBACnet(Me.FileFolderTextBox.Text, server)
            Else
                controller.BeginUpload(Me.FileFolderTextBox.Text, server)
            End If

            dialog.ShowDialog(Me)
        End Using

    End Sub

End Class
