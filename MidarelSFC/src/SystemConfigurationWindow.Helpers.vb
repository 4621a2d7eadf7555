' Partial-class helpers for the system configuration window that keep the tab pages, the Operation
' menu and the sheets in step with the loaded settings. The two visibility routines insert a page
' at a position that depends on its neighbouring page, so the order in which they are called
' decides where pages land. The other helpers refill the indoor, outdoor and control-object sheets
' from Settings, clear a pending sheet edit, and refresh the zone tree dialog. They also report
' input errors with the offending cell focused and show the selected model on the system label.
Option Explicit On
Option Strict On

Imports Midarel.SFC.UI.Forms
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Entity
Imports Midarel.Entity

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " Windowsフォーム デザイナで管理されるプロパティ "

#End Region


#Region " プライベート メソッド "

    ''' <summary>
    ''' 室外 TabPage の有効化・無効化
    ''' </summary>
    ''' <param name="visible">有効:True,無効:False</param>
    Private Sub ChangeVisibleOutdoorTabPage(ByVal visible As Boolean)
        ' Showing inserts the page right after ServerTabPage; if ServerTabPage is not in the
        ' collection, IndexOf gives -1, so the page goes to index 0.
        If visible Then
            If tabSetting.TabPages.Contains(Me.OutdoorTabPage) = False Then
                tabSetting.TabPages.Insert(tabSetting.TabPages.IndexOf(Me.ServerTabPage) + 1, Me.OutdoorTabPage)
                Me.OperationOutdoorToolStripMenuItem.Visible = True
                If Me.OperationToolStripMenuItem.DropDownItems.Contains(OperationOutdoorToolStripMenuItem) = False Then
                    Me.OperationToolStripMenuItem.DropDownItems.Add(OperationOutdoorToolStripMenuItem)
                    ' Operation is enabled again only when the item is actually added here,
                    ' because the hide branch leaves the item in the drop-down.
                    Me.OperationToolStripMenuItem.Enabled = Me.OperationToolStripMenuItem.DropDownItems.Count > 0
                End If
            End If
        Else
            ' Hiding removes the page from the tab control and hides the menu item, but the item
            ' stays in the Operation drop-down.
            Me.tabSetting.Controls.Remove(Me.OutdoorTabPage)
            Me.OperationOutdoorToolStripMenuItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' 室内 TabPage の有効化・無効化
    ''' </summary>
    ''' <param name="visible">有効:True,無効:False</param>
    Private Sub ChangeVisibleIndoorTabPage(ByVal visible As Boolean)
        If visible Then
            If tabSetting.TabPages.Contains(Me.IndoorTabPage) = False Then

                ' The indoor page is placed after the outdoor page; with the outdoor page hidden,
                ' IndexOf returns -1 and the page lands at index 0.
                tabSetting.TabPages.Insert(tabSetting.TabPages.IndexOf(Me.OutdoorTabPage) + 1, Me.IndoorTabPage)
                Me.OperationIndoorToolStripMenuItem.Visible = True
                If Me.OperationToolStripMenuItem.DropDownItems.Contains(OperationIndoorToolStripMenuItem) = False Then
                    Me.OperationToolStripMenuItem.DropDownItems.Add(OperationIndoorToolStripMenuItem)
                    Me.OperationToolStripMenuItem.Enabled = Me.OperationToolStripMenuItem.DropDownItems.Count > 0
                End If

                ' OtherTabPage is removed and reinserted so that it always sits directly after the
                ' newly shown indoor page.
                If tabSetting.TabPages.Contains(OtherTabPage) Then
                    tabSetting.TabPages.Remove(OtherTabPage)
                    tabSetting.TabPages.Insert(tabSetting.TabPages.IndexOf(IndoorTabPage) + 1, OtherTabPage)
                End If
            End If
        Else
            Me.tabSetting.Controls.Remove(Me.IndoorTabPage)
            Me.OperationIndoorToolStripMenuItem.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' 個別設定変更用シートデータを反映
    ''' </summary>
    Private Sub InitializeDetailSettings()
        ' Does nothing unless detail setting mode is on.
        If Me.SystemDefault.DetailSettingMode = False Then Exit Sub
        '-------------------------------------------------------------
        shtSystem.SetValue(0, 42, New Settings().SystemSetting.EventPriority) '初期化時にデフォルト値を画面に反映
        ' Outdoor settings and zone children are emptied first, so the indoor and outdoor sheet
        ' helpers run SetValue from empty lists.
        Settings.OutdoorSettings.Clear()        '削除
        Settings.ZoneSetting.Children.Clear()       '削除
        Dim inSheets As New IndoorSheets(Me.shtIndoor, Me.Settings, Me.Settings.ZoneSetting)
        inSheets.SetValue()
        Dim outSheets As New OutdoorSheets(Me.shtOutdoor, Me.Settings)
        outSheets.SetValue()
        Dim controlSheets As New ControlObjectSheets(Me.ControlObjectSheet, Me.Settings)
        controlSheets.InitializeAllSettings()
    End Sub


    ''' <summary>
    ''' シートデータの不正・不備を確定させる
    ''' </summary>
    ''' <returns>確定操作を行った場合:Trueを返す</returns>
    ''' <remarks>編集中・不正なデータがある場合の処理</remarks>
    Private Function FixSheetValue() As Boolean
        For Each Sheet As SettingSheet In SettingSheets
            ' Only the first sheet found in edit state has its edit state cleared; the loop stops
            ' there.
            If Sheet.EditState Then
                Sheet.EditState = False
                Return Sheet.EditState
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' ゾーン一覧文字列表示更新
    ''' </summary>
    Private Sub UpdateTreeDisplay()
        ' The tree is refreshed only when the dialog exists and the indoor sheet is not running.
        If _treeDialog IsNot Nothing Then
            If shtIndoor.IsRunning = False Then
                _treeDialog.UpdateTreeView()
            End If
        End If
    End Sub

    ''' <summary>入力チェック時の例外処理</summary>
    Private Sub ShowSheetsInadequateInputException(ByVal ex As InadequateInputException)
        Dim row As Integer = ex.Row
        Dim col As Integer = ex.Column
        ' Focus moves to the bad cell before the message box appears; SetSheetFocus takes column
        ' before row.
        SetSheetFocus(col, row, ex.Sheets)
        ' A non-negative MessageID selects a managed message filled with column and row names;
        ' otherwise the exception's own text is shown.
        If ex.MessageID > -1 Then
            ' Headers without a caption fall back to the index, so column 3 with no caption is
            ' reported as "3".
            Dim columnName As String = col.ToString
            If ex.Sheets.ColumnHeaders(ex.Column, 0).Caption IsNot Nothing _
            AndAlso String.IsNullOrEmpty(ex.Sheets.ColumnHeaders(ex.Column, 0).Caption) = False Then
                columnName = ex.Sheets.ColumnHeaders(ex.Column, 0).Caption
            End If
            Dim rowName As String = row.ToString
            If ex.Sheets.RowHeaders(0, ex.Row).Caption IsNot Nothing _
            AndAlso String.IsNullOrEmpty(ex.Sheets.RowHeaders(0, ex.Row).Caption) = False Then
                rowName = ex.Sheets.RowHeaders(0, ex.Row).Caption
            End If
            ' For message 238 on the system sheet, the row caption fills both placeholders.
            If ex.MessageID = 238 AndAlso ex.Sheets.Equals(Me.shtSystem) Then
                columnName = rowName
            End If
            MessageBox.Show( _
                Me.MessageManager.GetMessage(ex.MessageID, New Object() {columnName, rowName}), _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            MessageBox.Show( _
                ex.Message, _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>Indoor設定子要素一括更新</summary>
    Private Sub SetLinkChildrenValue(ByVal indoorSetting As IndoorSetting)
        ' Needs a selected tree node whose Tag is a ZoneComposite; otherwise the cast or the node
        ' access throws.
        Dim zone As ZoneComposite = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, ZoneComposite)
        Dim SaveSheets As New IndoorSheets(Me.shtIndoor, Me.Settings, zone)
        SaveSheets.ChangeChildrenValue(indoorSetting)
    End Sub

    ''' <summary>システム情報を設定する</summary>
    Private Sub SetSystemInformation()
        ' The model is looked up from the current system type and model number, and message 18
        ' combines the system name with that model's name.
        Dim Model As CorrespondenceModel = Parameter.SystemModelNameEntity.GetCorrespondenceModel(Me.Settings.SystemType, Me.Settings.SystemModelNo)
        Dim typeName As String = SettingUtility.GetSystemName(Me.Settings.SystemType, Me.MessageManager)
        Me.SystemModelLabel.Text = Me.MessageManager.GetMessage(18, typeName, Model.ModelName)
    End Sub

#End Region

End Class
