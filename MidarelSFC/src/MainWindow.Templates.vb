Imports Midarel.SFC.Manager

''' <content>
''' Tool > テンプレート出力 and Tool > インポート: the items of each system, and the model list.
''' </content>
Partial Public Class MainWindow
    Inherits BaseWindow

    ''' <summary>
    ''' The system type, server type and update number the template and import item of one system
    ''' names (the README's data paragraph lists them with the models they reach).
    ''' </summary>
    Private Function GetTemplateTarget(ByVal item As Object) As (System As SystemTypes, Server As ServerTypes, Update As Integer)
        ' The template and import items of one system return the same target, so both menus reach
        ' the same model. Checks run top to bottom and the first match wins.
        If item Is ToolTemplateTSC0ToolStripMenuItem OrElse item Is ToolImportTSC0ToolStripMenuItem Then
            Return (SystemTypes.DualLocal, ServerTypes.Undefined, 0)
        ElseIf item Is ToolTemplateTSC1ToolStripMenuItem OrElse item Is ToolImportTSC1ToolStripMenuItem Then
            Return (SystemTypes.MultiLocal, ServerTypes.WhmTouchScreen, 0)
        ElseIf item Is ToolTemplateTSC1TypeCtToolStripMenuItem OrElse item Is ToolImportTSC1TypeCtToolStripMenuItem Then
            Return (SystemTypes.MultiLocal, ServerTypes.CT, 0)
        ElseIf item Is ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem OrElse item Is ToolImportTSC1TypeCtUpdate1ToolStripMenuItem Then
            Return (SystemTypes.MultiLocal, ServerTypes.CT, 1)
        ElseIf item Is ToolTemplateCMToolStripMenuItem OrElse item Is ToolImportCMToolStripMenuItem OrElse
               item Is ToolTemplateSeemasToolStripMenuItem OrElse item Is ToolImportSeemasToolStripMenuItem Then
            ' CM and Seemas items share this target, so once mapped the two can no longer be told
            ' apart.
            Return (SystemTypes.ConventionalLocal, ServerTypes.Undefined, 0)
        ElseIf item Is ToolTemplateSeemasProductGapToolStripMenuItem OrElse item Is ToolImportSeemasProductGapToolStripMenuItem Then
            ' Product gap items differ from their plain Seemas and Smart items only by update
            ' number 1.
            Return (SystemTypes.ConventionalLocal, ServerTypes.Undefined, 1)
        ElseIf item Is ToolTemplateSmartToolStripMenuItem OrElse item Is ToolImportSmartToolStripMenuItem Then
            Return (SystemTypes.ConventionalMini, ServerTypes.Undefined, 0)
        ElseIf item Is ToolTemplateSmartProductGapToolStripMenuItem OrElse item Is ToolImportSmartProductGapToolStripMenuItem Then
            Return (SystemTypes.ConventionalMini, ServerTypes.Undefined, 1)
        ElseIf item Is ToolTemplateWBCToolStripMenuItem OrElse item Is ToolImportWBCToolStripMenuItem Then
            Return (SystemTypes.Web, ServerTypes.Undefined, 0)
        ElseIf item Is ToolTemplateBACToolStripMenuItem OrElse item Is ToolImportBACToolStripMenuItem Then
            Return (SystemTypes.BACnet, ServerTypes.BACnet, 0)
        ElseIf item Is ToolTemplateBAC2ToolStripMenuItem OrElse item Is ToolImportBAC2ToolStripMenuItem Then
            ' BAC2 carries update number 2, not 1, unlike the other updated systems here.
            Return (SystemTypes.BACnet, ServerTypes.BACnet, 2)
        ElseIf item Is ToolTemplateBacIfToolStripMenuItem OrElse item Is ToolImportBacIfToolStripMenuItem Then
            ' These BacIf items are put back into their drop-downs by ChangeSecretModeVisible only
            ' in secret mode, and only when a BACIF main-server entity exists.
            Return (SystemTypes.BACnet, ServerTypes.BacNetInterWorksServer, 0)
        ElseIf item Is ToolTemplateBacLocalToolStripMenuItem OrElse item Is ToolImportBacLocalToolStripMenuItem Then
            Return (SystemTypes.BACnet, ServerTypes.LocalServer, 0)
        ElseIf item Is ToolTemplateMultiRemoteToolStripMenuItem OrElse item Is ToolImportMultiRemoteToolStripMenuItem Then
            ' Any item not matched above falls through to WifiControl. That includes both Wifi
            ' control items, and also any unexpected sender, which gets this target rather than an
            ' error.
            Return (SystemTypes.MultiRemote, ServerTypes.Undefined, 0)
        End If
        ' wifi con if
        Return (SystemTypes.WifiControl, ServerTypes.Undefined, 0)
    End Function

    ''' <summary>
    ''' テンプレート出力 and インポート > each system ClickEvent: テンプレート出力 saves the address workbook
    ''' of the item's model where the user chooses; インポート opens a filled one of that model in the
    ''' editor (the item's text names the system in the progress dialog).
    ''' </summary>
    Private Sub ToolTemplateSystemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _
        ToolTemplateTSC0ToolStripMenuItem.Click, ToolTemplateTSC1ToolStripMenuItem.Click, ToolTemplateTSC1TypeCtToolStripMenuItem.Click,
        ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem.Click, ToolTemplateCMToolStripMenuItem.Click, ToolTemplateSmartToolStripMenuItem.Click,
        ToolTemplateSmartProductGapToolStripMenuItem.Click, ToolTemplateSeemasToolStripMenuItem.Click, ToolTemplateSeemasProductGapToolStripMenuItem.Click,
        ToolTemplateWBCToolStripMenuItem.Click, ToolTemplateBACToolStripMenuItem.Click, ToolTemplateBAC2ToolStripMenuItem.Click,
        ToolTemplateBacIfToolStripMenuItem.Click, ToolTemplateBacLocalToolStripMenuItem.Click, ToolTemplateMultiRemoteToolStripMenuItem.Click,
        ToolTemplateWifiControlToolStripMenuItem.Click,
        ToolImportTSC0ToolStripMenuItem.Click, ToolImportTSC1ToolStripMenuItem.Click, ToolImportTSC1TypeCtToolStripMenuItem.Click,
        ToolImportTSC1TypeCtUpdate1ToolStripMenuItem.Click, ToolImportCMToolStripMenuItem.Click, ToolImportSmartToolStripMenuItem.Click,
        ToolImportSmartProductGapToolStripMenuItem.Click, ToolImportSeemasToolStripMenuItem.Click, ToolImportSeemasProductGapToolStripMenuItem.Click,
        ToolImportWBCToolStripMenuItem.Click, ToolImportBACToolStripMenuItem.Click, ToolImportBAC2ToolStripMenuItem.Click,
        ToolImportBacIfToolStripMenuItem.Click, ToolImportBacLocalToolStripMenuItem.Click, ToolImportMultiRemoteToolStripMenuItem.Click,
        ToolImportWifiControlToolStripMenuItem.Click

        ' Template output and import share this one handler. GetTemplateTarget gives the model,
        ' and the item's parent menu chooses the action.
        Try
            Dim item As ToolStripItem = DirectCast(sender, ToolStripItem)
            Dim target = GetTemplateTarget(item)
            ' OwnerItem is the drop-down item that holds the clicked item. Items under インポート
            ' import, and every other item outputs a template.
            If item.OwnerItem Is ToolImportToolStripMenuItem Then
                ' Only the import passes item.Text, which the progress dialog shows as the system
                ' name.
                ImportTemplateFiles(target.System, item.Text, target.Server, target.Update)
            Else
                OutputTemplateFiles(target.System, target.Server, target.Update)
            End If

        Catch ex As ApplicationException
            ' ApplicationException is caught before Exception because it derives from it. In the
            ' reverse order the general handler would take these errors too.
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' テンプレート出力 > model list ClickEvent: the outdoor and indoor models of the frequency and
    ''' customer chosen in 周波数設定 are written into a copy of the model list workbook (app setting
    ''' ModelList) where the user chooses, while the progress dialog shows.
    ''' </summary>
    Private Sub ToolTemplateModelListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolTemplateModelListToolStripMenuItem.Click

        Try
            Dim fileName As String
            Using dialog As New SaveFileDialog
                ' The pattern "*." plus OutputExtension fills the placeholder in message 12, and
                ' DefaultExt below uses the same extension.
                dialog.Filter = MessageManager.GetMessage(12, String.Format("*.{0}", OutputExtension)) ' "テンプレートファイル(*.{0})|*.{0}"
                dialog.DefaultExt = OutputExtension
                If dialog.ShowDialog(Me) <> DialogResult.OK Then
                    ' Cancelling returns before ChangeModelData, so neither the equipment master
                    ' nor the file is touched.
                    Return
                End If
                fileName = dialog.FileName
            End Using

            ' The equipment master of the current frequency and customer is read again, so the
            ' written list matches the model chosen in 周波数設定.
            ChangeModelData()

            ' The manager and the dialog share one Using, so both are disposed together only after
            ' the dialog has closed.
            Using manager As New ModelListManager(MessageManager, Parameter), progressDialog As New ProcessProgressDialog()
                manager.SynchronizingObject = Me
                ' The handlers are attached before BeginModelOutput, so the dialog receives every
                ' state and progress change from the start.
                AddHandler manager.ProcessStateChanged, AddressOf progressDialog.ProcessStateChanged
                AddHandler manager.ProgressChanged, AddressOf progressDialog.ProgressChanged

                progressDialog.Text = ToolTemplateModelListToolStripMenuItem.Text
                ' MaxPercentage is taken from the manager before output starts, so reported
                ' progress counts against that total.
                progressDialog.MaxPercentage = manager.GetMaxProcess
                ' The output is started before ShowDialog, because ShowDialog blocks this method
                ' until the dialog closes.
                manager.BeginModelOutput(fileName)

                ' The dialog is owned by this window, and leaving it ends the Using block that
                ' disposes the manager.
                progressDialog.ShowDialog(Me)
            End Using

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

End Class
