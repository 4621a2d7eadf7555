Imports System.IO
Imports PSC.Framework.Util
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Sheets

Partial Public Class MainWindow
    Inherits BaseWindow

    ''' <summary>
    ''' 周波数設定の機種メニュー ClickEvent (added to every 50 Hz and 60 Hz item in Initialize).
    ''' The item sets the project's frequency and customer, becomes the only checked item, and
    ''' the equipment master of that frequency and customer is read.
    ''' </summary>
    Private Sub ModelToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Try
            Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

            ChangeFrequency(item)
            ChangeCustomer(item)
            ChangeModelMenuItemChecked(item)
            ChangeModelData()

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 最近使ったファイル ClickEvent: opens the setting file of the history entry in the item's Tag,
    ''' as a double-click on the history sheet does.
    ''' </summary>
    Private Sub HistoryToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Try
            Dim history As HistoryEntity = DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, HistoryEntity)

            If Not File.Exists(history.FilePath) Then
                Throw New ApplicationException(MessageManager.GetMessage(101)) ' "ファイルは存在しません。"
            End If

            Dim manager As New SettingManager
            Dim settings As Settings = manager.Read(history.FilePath)
            If settings Is Nothing Then
                Throw New ApplicationException(MessageManager.GetMessage(2)) ' "読込に失敗しました。"
            End If

            Execute(settings, history.FilePath)

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 選択している履歴を削除 ClickEvent (also the history sheet's Delete key): after message 286 the
    ''' selected rows leave the project's history; the sheet and 最近使ったファイル are built anew.
    ''' </summary>
    Private Sub ToolHistoryDeleteSelectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolHistoryDeleteSelectToolStripMenuItem.Click

        Try
            If HistorySheet.MaxRows = 0 OrElse MessageManager.Show(286, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                Return
            End If

            Dim historySheets As New HistorySheets(HistorySheet, Parameter)
            historySheets.Remove()
            UpdateHistory()

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' すべて削除 ClickEvent: the project's history is emptied; the sheet and 最近使ったファイル follow.
    ''' </summary>
    Private Sub ToolHistoryDeleteAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolHistoryDeleteAllToolStripMenuItem.Click

        Try
            Parameter.ProjectEntity.HistoryCollection.Clear()
            UpdateHistory()

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 初期化ツール ClickEvent: starts the program that app setting Initializer names (relative to the
    ''' application path, as Initialize checks it), in its own folder.
    ''' </summary>
    Private Sub ToolInitializationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolInitializationToolStripMenuItem.Click

        Try
            Dim initializerPath As String = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Initializer"))
            Process.Start(New ProcessStartInfo(initializerPath) With {.WorkingDirectory = Path.GetDirectoryName(initializerPath)})

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' download ClickEvent: the setting download window; a download that ends with OK has read the
    ''' downloaded settings file, which is then opened in the editor and added to the history, as
    ''' File > Open does.
    ''' </summary>
    Private Sub FileDownloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileDownloadToolStripMenuItem.Click

        Try
            Using settingDownloadWindow As New SettingDownloadWindow()
                settingDownloadWindow.Parameter = Parameter
                settingDownloadWindow.IsSecretMode = IsSecretMode

                If settingDownloadWindow.ShowDialog(Me) <> DialogResult.OK Then
                    Return
                End If

                Execute(settingDownloadWindow.DownloadSettings, settingDownloadWindow.DownloadSettingFilePath)
            End Using

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' pulse check ClickEvent: the pulse check window.
    ''' </summary>
    Private Sub ToolPulseCheckStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolPulseCheckStripMenuItem.Click

        Try
            Using pulseCheckWindow As New PulseCheckWindow()
                pulseCheckWindow.Parameter = Parameter
                pulseCheckWindow.IsSecretMode = IsSecretMode
                pulseCheckWindow.ShowDialog(Me)
            End Using

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' address search > bacnet > bnif and > wifi con if ClickEvent: the address search of the BACnet
    ''' interface (BNIF) server model, or of the Wifi control model (which has no server type of its own).
    ''' </summary>
    Private Sub ToolAddressSearchStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolAddressSearchBnifStripMenuItem.Click, ToolAddressSearchWifiControlStripMenuItem.Click

        Try
            If sender Is ToolAddressSearchBnifStripMenuItem Then
                ExecuteAddressSearch(SystemTypes.BACnet, ServerTypes.BacNetInterWorksServer)
            Else
                ExecuteAddressSearch(SystemTypes.WifiControl, ServerTypes.Undefined)
            End If

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' usb download ClickEvent: the download package of the BACnet interface (BNIF) server model
    ''' on the USB drive chosen.
    ''' </summary>
    Private Sub ToolUsbDownloadStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolUsbDownloadStripMenuItem.Click

        Try
            OutputDownloadFilesToUsb(SystemTypes.BACnet, ServerTypes.BacNetInterWorksServer)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

End Class
