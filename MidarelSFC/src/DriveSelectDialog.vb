' Fills a list with the root paths of removable drives that are ready and formatted FAT32, selects
' the first one, and enables OK only when at least one drive is listed; the caller reads the
' chosen root path back through SelectDrivePath.
Option Strict On
Option Explicit On

Imports System.IO

''' <summary>
''' ドライブ選択ダイアログ
''' </summary>
''' <remarks></remarks>
Public Class DriveSelectDialog
    Inherits BaseWindow

    ''' <summary>
    ''' ダイアログのタイトルを設定します
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property DialogTitle() As String
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' 選択したドライブのパスを取得します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectDrivePath() As String
        Get
            If 0 < Me.DriveListView.SelectedItems.Count Then
                ' The Tag holds only the root path, such as "E:\", while the shown text also
                ' carries the volume label.
                Return Convert.ToString(Me.DriveListView.SelectedItems(0).Tag)
            End If

            ' Nothing selected gives an empty string.
            Return String.Empty
        End Get
    End Property

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Me.BasicStatusBar1.Visible = False
        Me.UpdateDriveList()
        Me.OkActionButton.Enabled = (0 < DriveListView.Items.Count)
    End Sub

    Private Sub UpdateDriveList()
        Dim drive As DriveInfo
        Dim lvi As ListViewItem
        Try
            DriveListView.BeginUpdate()
            DriveListView.Clear()
            For Each drive In DriveInfo.GetDrives
                ' AndAlso makes sure DriveFormat is read only on a ready drive.
                If (drive.DriveType = DriveType.Removable AndAlso drive.IsReady) Then
                    If drive.DriveFormat.Equals("FAT32", StringComparison.OrdinalIgnoreCase) Then
                        lvi = New ListViewItem
                        lvi.Text = String.Format("{0} ({1})", drive.RootDirectory.FullName, drive.VolumeLabel)
                        lvi.Tag = drive.RootDirectory.FullName
                        ' Only the first added item is selected, since the count is still zero
                        ' then.
                        lvi.Selected = (DriveListView.Items.Count < 1)
                        DriveListView.Items.Add(lvi)
                    End If
                End If
            Next drive
        Finally
            ' Runs even if a drive query throws, so the list view always resumes redrawing.
            DriveListView.EndUpdate()
        End Try
    End Sub

End Class
