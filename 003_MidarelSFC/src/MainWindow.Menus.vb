Imports System.IO
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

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

End Class
