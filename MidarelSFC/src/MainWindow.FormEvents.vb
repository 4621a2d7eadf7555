' Handles the main window's lifecycle events and sends the File menu items to the matching button
' handlers. Closing runs in two steps: FormClosing asks for confirmation and decides whether the
' position is saved, then FormClosed writes Parameter and applies the app config. The lifecycle
' handlers report exceptions through ShowException instead of letting them escape.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports Midarel.SFC.Manager

Partial Public Class MainWindow
    Inherits BaseWindow

#Region "属性、変数定義"

#End Region

#Region "プロパティ定義"

    ''' <summary>
    ''' Browsable(False) hides these plain field wrappers from the designer's property grid.
    ''' </summary>
    <Browsable(False)>
    Public Property RecentUseLimit As Integer
        Get
            Return _recentUseLimit
        End Get
        Set(value As Integer)
            _recentUseLimit = value
        End Set
    End Property

    <Browsable(False)>
    Public Property IsSecretMode As Boolean
        Get
            Return _isSecretMode
        End Get
        Set(value As Boolean)
            _isSecretMode = value
        End Set
    End Property

#End Region

    Private Sub MainWindow_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Me.BringToForeground()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub MainWindow_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            ' Hiding the form also raises VisibleChanged, so the history and secret-mode refresh
            ' runs only when the form becomes visible.
            If Not Me.Visible Then
                Return
            End If
            UpdateHistory()
            ChangeSecretModeVisible()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub MainWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Any answer to message 103 other than OK keeps the form open and leaves SavePosition
            ' untouched.
            If Me.MessageManager.Show(103, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                e.Cancel = True
                Return
            End If
            ' The position is saved only for the Normal or Maximized state, never for the
            ' Minimized state.
            Me.SavePosition = Not (Me.WindowState = FormWindowState.Minimized)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub MainWindow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' FormClosed fires only after FormClosing was not cancelled, so settings are written
            ' only for a confirmed close.
            Dim manager As New ParameterManager()
            manager.Write(Parameter)
            _appConfigManager.ChangeAppConfig()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub FileNewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileNewToolStripMenuItem.Click
        ' The menu items reuse the toolbar and button handlers, so both paths behave the same.
        CreateButton_Click(sender, e)
    End Sub

    Private Sub FileOpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileOpenToolStripMenuItem.Click
        ChangeButton_Click(sender, e)
    End Sub

    Private Sub FileUploadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileUploadToolStripMenuItem.Click
        UploadToolStripButton_Click(sender, e)
    End Sub

End Class
