' Dialog that lets the user pick a folder holding a backup, checks it, and exposes the chosen
' folder and whether trend data should also be restored. Initialize pre-fills the all-users
' application data backup folder if it exists, and keeps OK disabled until Browse accepts a
' folder. Both Browse and OK run CheckFolder, which requires backup.zip in the folder and a
' backup.txt entry inside it. Check failures are raised as ApplicationException and shown as
' messages. The trend checkbox is enabled only in secret mode for SystemB when HasTrendFile
' confirms the listed log files.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Linq


Imports PSC.Framework.Util
Imports Midarel.File
Imports Midarel.Entity
Imports Midarel.Common.Manager

Public Class RestoreConfirmDialog
    Inherits BaseWindow

    ''' <summary>
    ''' Set by the caller through SystemType; Browse compares it only with SystemB to decide whether
    ''' trend files are examined.
    ''' </summary>
    Dim _systemType As Midarel.SystemTypes
    Dim _zipFileName As String = "backup.zip"
#Region " Properties "

    Public WriteOnly Property SystemType() As Midarel.SystemTypes
        Set(ByVal value As Midarel.SystemTypes)
            _systemType = value
        End Set
    End Property

    Public ReadOnly Property RestoreTrend() As Boolean
        Get
            Return TrendCheckBox.Checked
        End Get
    End Property

    Public ReadOnly Property RestoreDirectory() As String
        Get
            Return FolderTextBox.Text
        End Get
    End Property
#End Region

#Region " EventHandlers "

    Private Sub BrowseButton_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles BrowseButton.Click

        Try

            Using dialog As New FolderBrowserDialog

                dialog.SelectedPath = FolderTextBox.Text

                If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Dim path As String = dialog.SelectedPath
                    ' CheckFolder throws before the text box or OK button change, so an invalid
                    ' choice leaves the previous selection and button state untouched.
                    CheckFolder(path)

                    If Me.IsSecretMode AndAlso _
                        _systemType = SystemTypes.SystemB Then
                        Dim hasTrend As Boolean = HasTrendFile(path)
                        TrendCheckBox.Enabled = hasTrend
                        ' Clearing the check keeps RestoreTrend false for a folder whose trend
                        ' data did not verify.
                        If Not hasTrend Then
                            TrendCheckBox.Checked = False
                        End If
                    End If

                    FolderTextBox.Text = dialog.SelectedPath
                    OkActionButton.Enabled = True
                End If
            End Using
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    Private Sub OkActionButton_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles OkActionButton.Click

        Try

            ' Validates the trimmed text again, since the folder's contents can change between
            ' Browse and OK; DialogResult is set only when no exception is thrown.
            Check()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)

        End Try

    End Sub

#End Region

#Region " Methods "

    Protected Overrides Sub Initialize()

        MyBase.Initialize()

        TrendCheckBox.Checked = False
        TrendCheckBox.Enabled = False

        OkActionButton.Enabled = False

        Dim path As String


        path = String.Format("{0}\backup", PSC.Framework.Util.AppUtils.GetAllUsersAppDataPath())

        If Directory.Exists(path) Then
            FolderTextBox.Text = path
            FolderTextBox.SelectionStart = 0
        Else
            FolderTextBox.Text = String.Empty
        End If

    End Sub

    ''' <summary>
    ''' チェック処理
    ''' </summary>
    Private Sub Check()

        Dim path As String = FolderTextBox.Text.Trim()
        CheckFolder(path)

    End Sub

    ''' <summary>
    ''' フォルダチェック処理
    ''' </summary>
    Private Sub CheckFolder(ByVal path As String)

        If String.IsNullOrEmpty(path) Then
            ' An empty path gets message 601, while a missing folder, a missing zip and a missing
            ' backup.txt entry all share message 602.
            Throw New ApplicationException(MessageManager.GetMessage(601))
        End If

        If Not System.IO.Directory.Exists(path) Then
            Throw New ApplicationException(MessageManager.GetMessage(602))
        End If

        Dim fileName As String

        fileName = System.IO.Path.Combine(path, _zipFileName)

        If Not System.IO.File.Exists(fileName) Then
            '指定されたフォルダに必要なファイルが見つかりません。
            Throw New ApplicationException(MessageManager.GetMessage(602))
        End If

        ' The zip is disposed by Using even when the missing-entry exception leaves the block.
        Using stream As New ZipStream(fileName)

            If Not stream.Exists("backup.txt") Then
                '指定されたフォルダに必要なファイルが見つかりません。
                Throw New ApplicationException(MessageManager.GetMessage(602))
            End If

        End Using

    End Sub

    ''' <summary>
    ''' トレンドファイルチェック処理
    ''' </summary>
    Private Function HasTrendFile(ByVal path As String) As Boolean

        Dim fileName As String

        ' Trend data is valid only if trend.txt exists and every entry it lists matches a file on
        ' disk.
        fileName = System.IO.Path.Combine(path, "trend.txt")

        If Not System.IO.File.Exists(fileName) Then
            Return False
        End If

        Dim logCollection As LogCollection
        Dim logFileName As String

        logCollection = New LogCollection

        Using stream As New LogStream(fileName, SystemTypes.SystemB)
            stream.Read(logCollection)
        End Using

        ' Each entry's '/'-separated name is resolved under the folder, for example logs/a.dat
        ' becomes folder\logs\a.dat on Windows. The loop returns False on the first missing file
        ' or size mismatch, so an empty list yields True.
        For Each logEntity As LogEntity In logCollection

            logFileName = System.IO.Path.Combine(path, logEntity.FileName.Replace("/", System.IO.Path.DirectorySeparatorChar))

            If Not System.IO.File.Exists(logFileName) Then
                Return False
            End If

            Dim fileInfo As New FileInfo(logFileName)

            If fileInfo.Length <> logEntity.Size Then
                Return False
            End If

        Next

        Return True

    End Function


#End Region

End Class
