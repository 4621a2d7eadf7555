' Event handlers for the system configuration window turn user actions on the zone tree and
' several ElTabelle sheets into changes on the in-memory settings objects and the related menu
' state. Almost every handler wraps its work in Try/Catch and passes exceptions to ShowException,
' so a failed edit shows a message instead of escaping the event. Handlers that change data set
' the shared IsEdited flag to True. Sheet wrapper objects (ZoneNameSheets, DemandIndoorSheets,
' ControlLinkSheets and others) are built fresh in each event around the sheet control and
' Settings, so they carry no state between events. The shared _oldActiveCellValue field is written
' when editing starts and is read back by CellNotify to undo overlong input.
Imports System.Linq
Imports System.ApplicationException
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Common.Console
Imports PSC.Framework.Common.Utility
Imports PSC.Framework.Net
Imports PSC.Framework.Net.Smtp
Imports Midarel.Common.Util
Imports Midarel.Components.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Shared.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Attribute
Imports Midarel.SFC.Log
Imports PSC.Framework.Common
Imports System.Text

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "室内制御関連機器設定関連"

    ''' <summary>
    ''' Saves the cell text at the moment editing starts into _oldActiveCellValue, the same field
    ''' the zone-name handlers write and restore from.
    ''' </summary>
    Private Sub shtIndoor_EnterEdit(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.EnterEditEventArgs) Handles shtIndoor.EnterEdit
        Try
            ' Enter キー押下時点の値を保持
            _oldActiveCellValue = shtIndoor.ActiveCell.Text
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "Tree 関連"

    ''' <summary>
    ''' Switches menu and toolbar groups to match the selected tree level and, for a zone node,
    ''' redraws the indoor sheet for that zone.
    ''' </summary>
    Private Sub ZoneTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ZoneTreeView.AfterSelect
        Dim oldCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Zone items and indoor-unit items take opposite values, so one group is on while the
            ' other is off. For example, if EnableLevel is 1, selecting a level-0 node turns on
            ' zone add and turns off new, copy, multi-copy and delete; a level-1 node reverses
            ' this.
            Dim enabled As Boolean = (e.Node.Level <> Settings.LevelSetting.EnableLevel)

            OperationIndoorZoneAddToolStripMenuItem.Enabled = enabled
            tsbZoneAdd.Enabled = enabled
            ZoneAppendToolStripMenuItem.Enabled = enabled

            OperationIndoorNewToolStripMenuItem.Enabled = Not enabled
            OperationIndoorCopyToolStripMenuItem.Enabled = Not enabled
            OperationIndoorMultiCopyToolStripMenuItem.Enabled = Not enabled
            OperationIndoorDeleteToolStripMenuItem.Enabled = Not enabled

            ' The node is compared by reference with ZoneTreeView.TopNode; only that node has
            ' rename and delete turned off.
            Dim zoneEditAndDeleteEnbled As Boolean = (e.Node IsNot ZoneTreeView.TopNode)
            OperationIndoorZoneEditToolStripMenuItem.Enabled = zoneEditAndDeleteEnbled
            tsbZoneEdit.Enabled = zoneEditAndDeleteEnbled
            ZoneChangeToolStripMenuItem.Enabled = zoneEditAndDeleteEnbled
            OperationIndoorZoneDeleteToolStripMenuItem.Enabled = zoneEditAndDeleteEnbled
            tsbZoneDelete.Enabled = zoneEditAndDeleteEnbled
            ZoneDeleteToolStripMenuItem.Enabled = zoneEditAndDeleteEnbled

            ' _isRun is True only while ShowIndoorSetting and ChangeIndoorMenuEnabled run, so any
            ' code that reads it during the refresh sees True.
            If TypeOf (ZoneTreeView.SelectedNode.Tag) Is ZoneComposite Then
                _isRun = True
                ShowIndoorSetting(ZoneTreeView.SelectedNode.Tag)

                ' 室内用メニュー
                ChangeIndoorMenuEnabled()
                _isRun = False
            End If
        Catch ex As Exception
            ShowException(ex)
        Finally
            ' Restores the previous cursor on every path, including exceptions.
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' Selects the node under the pointer on a left or right click, so menu commands act on the
    ''' clicked node. Other mouse buttons are ignored.
    ''' </summary>
    Private Sub ZoneTreeView_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ZoneTreeView.NodeMouseClick
        If e.Button <> Windows.Forms.MouseButtons.Left AndAlso
           e.Button <> Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If

        ' Nothing to do when the clicked node is already selected.
        If e.Node Is ZoneTreeView.SelectedNode Then
            Exit Sub
        End If

        ZoneTreeView.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' A left double-click toggles expand or collapse and then opens a rename through the rename
    ''' menu handler, which only edits nodes that have a parent.
    ''' </summary>
    Private Sub ZoneTreeView_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ZoneTreeView.NodeMouseDoubleClick
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

        Try
            If Not e.Node.IsExpanded Then
                e.Node.Expand()
            Else
                e.Node.Collapse()
            End If

            ZoneChangeToolStripMenuItem_Click(sender, e)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only drags whose data holds a DragDropRangeItem and shows the Copy effect. For any
    ''' other data, Effect is left as it is and the drop is not accepted.
    ''' </summary>
    Private Sub ZoneTreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ZoneTreeView.DragEnter
        If Not e.Data.GetDataPresent(GetType(DragDropRangeItem)) Then
            Exit Sub
        End If
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Moves the indoor units in the dragged sheet rows from the currently selected zone into the
    ''' zone under the drop point.
    ''' </summary>
    Private Sub ZoneTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ZoneTreeView.DragDrop
        Try
            If Not e.Data.GetDataPresent(GetType(DragDropRangeItem)) Then
                Exit Sub
            End If

            ' DragEventArgs X and Y are screen coordinates. Subtracting the control's screen
            ' origin turns them into client coordinates for GetNodeAt. For example, an origin of
            ' (100,200) and a drop at (150,230) gives the client point (50,30).
            Dim p As Point = ZoneTreeView.PointToScreen(Point.Empty)
            If ZoneTreeView.GetNodeAt(e.X - p.X, e.Y - p.Y) Is Nothing Then
                Exit Sub
            End If

            Dim aryDragDrop As DragDropRangeItem
            Dim parentZone As ZoneComposite
            Dim child As ZoneComposite
            Dim dragDropRowCount As Integer

            Dim newParentZoneNode As TreeNode = ZoneTreeView.GetNodeAt(e.X - p.X, e.Y - p.Y)
            ' Dropping onto the zone that is already selected does nothing.
            If ZoneTreeView.SelectedNode.Equals(newParentZoneNode) Then
                Exit Sub
            End If

            ' Only nodes at EnableLevel can receive units, and the Tags of both the source node
            ' and the target node must be ZoneComposite.
            If newParentZoneNode.Level <> Settings.LevelSetting.EnableLevel Then
                Exit Sub
            End If
            If Not TypeOf ZoneTreeView.SelectedNode.Tag Is ZoneComposite Then
                Exit Sub
            End If
            If Not TypeOf newParentZoneNode.Tag Is ZoneComposite Then
                Exit Sub
            End If

            ' parentZone holds the selected (source) zone, and child holds the drop-target zone
            ' that receives the units.
            parentZone = TryCast(ZoneTreeView.SelectedNode.Tag, ZoneComposite)
            child = TryCast(newParentZoneNode.Tag, ZoneComposite)

            ' The ranges are sorted with aryDragDrop itself as the IComparer, so rows are handled
            ' in the order that comparer defines.
            aryDragDrop = TryCast(e.Data.GetData(GetType(DragDropRangeItem)), DragDropRangeItem)

            ' 行選択順序をソート
            System.Array.Sort(aryDragDrop.Range, aryDragDrop)

            dragDropRowCount = 0

            ' Each row's IndoorSetting comes from its shtIndoor Tag. A unit moves only if it is
            ' currently a child of the source zone: it is added to the target first and then
            ' removed from the source. After the loop the sheet is redrawn for the source zone.
            For Each r As Range In aryDragDrop.Range
                For index = r.TopRow To r.BottomRow

                    Dim indoor As IndoorSetting = shtIndoor.Rows(index).Tag

                    If parentZone.Children.Contains(indoor) Then
                        child.Add(indoor)
                        parentZone.Remove(indoor)
                    End If

                    dragDropRowCount = dragDropRowCount + 1
                Next
            Next

            ' 設定変更中状態
            IsEdited = True

            ' 表示を更新
            ShowIndoorSetting(parentZone)

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a zone only when a tree node is selected.
    ''' </summary>
    Private Sub ZoneAppendToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoneAppendToolStripMenuItem.Click
        Try
            If ZoneTreeView.SelectedNode Is Nothing Then
                Exit Sub
            End If
            AppendZone()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a rename of the selected node; a node without a parent is never renamed. LabelEdit is
    ''' turned on only for this edit and is turned off again in AfterLabelEdit.
    ''' </summary>
    Private Sub ZoneChangeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoneChangeToolStripMenuItem.Click
        If ZoneTreeView.SelectedNode IsNot Nothing AndAlso ZoneTreeView.SelectedNode.Parent IsNot Nothing Then
            ZoneTreeView.LabelEdit = True
            If Not ZoneTreeView.SelectedNode.IsEditing Then
                ZoneTreeView.SelectedNode.BeginEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the edited zone name. Nothing means the edit was abandoned, so only LabelEdit is
    ''' reset. An empty label is cancelled without a message. A name with exclusion characters, or
    ''' longer than 32 characters, shows a message and reopens the editor. Any other name is stored
    ''' on the node's ZoneComponent.
    ''' </summary>
    Private Sub ZoneTreeView_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles ZoneTreeView.AfterLabelEdit
        If e.Label Is Nothing Then
            ZoneTreeView.LabelEdit = False
            Return
        End If

        If e.Label.Length > 0 Then
            If Not PSC.Framework.Util.StringUtils.HasExclusionCharacter(e.Label) Then
                ' Length counts characters, not bytes: a 32-character name is accepted and a
                ' 33-character name is refused.
                If e.Label.Length > 32 Then
                    MessageManager.Show(MessageId.SFC231, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.CancelEdit = True
                    e.Node.BeginEdit()
                Else
                    ' EndEdit(False) commits the label, and the same text is copied to the Tag
                    ' object so the tree and the settings match.
                    e.Node.EndEdit(False)

                    Dim zoneObj As ZoneComponent = CType(e.Node.Tag, ZoneComponent)
                    zoneObj.Name = e.Label

                    ' 設定変更が行われた時の処理
                    IsEdited = True
                End If
            Else
                MessageBox.Show(String.Format(MessageManager.GetMessage(MessageId.SFC303), e.Label), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.CancelEdit = True
                e.Node.BeginEdit()
            End If
        Else
            e.CancelEdit = True
        End If
        ' Reached on every path except the Nothing case, which has already reset LabelEdit before
        ' returning.
        ZoneTreeView.LabelEdit = False
    End Sub

    ''' <summary>
    ''' Deletion is done by RemoveZone; any exception becomes a message.
    ''' </summary>
    Private Sub ZoneDeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoneDeleteToolStripMenuItem.Click
        Try
            RemoveZone()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "文字印字設定関連"

    ''' <summary>
    ''' For a row whose Tag is an IndoorSetting, any change sets IsEdited, but only column 4 is
    ''' written back, as FileWrite. Rows without such a Tag are ignored.
    ''' </summary>
    Private Sub shtCustom_ValueChanged(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)
        Dim indoor As IndoorSetting = TryCast(shtCustom.Rows(e.Position.Row).Tag, IndoorSetting)
        If indoor Is Nothing Then
            Exit Sub
        End If

        IsEdited = True

        Select Case e.Position.Column
            Case 4
                indoor.FileWrite = CInt(shtCustom.GetValue(e.Position))
        End Select
    End Sub

#End Region

#Region "ゾーン名称設定関連"

    ''' <summary>
    ''' A click in column 0 selects the whole row. The range string uses 1-based row numbers, so
    ''' clicking row index 2 selects "3:3".
    ''' </summary>
    Private Sub shtZoneNameSetting_CellClick(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs) Handles shtZoneNameSetting.CellClick
        Try
            If e.Column = 0 Then
                shtZoneNameSetting.UIReSelection(New Range(String.Format("{0}:{0}", e.Row + 1)))
            End If

            ' ゾーン名設定用メニュー
            ChangeZoneMenuEnabled()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a block is selected, a fixed KeyAction value is sent to the sheet and the zone-name
    ''' menu state is refreshed.
    ''' </summary>
    Private Sub shtZoneNameSetting_BlockSelected(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.BlockSelectedEventArgs) Handles shtZoneNameSetting.BlockSelected
        Try
            shtZoneNameSetting.KeyAction(CType(16, GrapeCity.Win.ElTabelleSheet.KeyAction))

            ' ゾーン名設定用メニュー
            ChangeZoneMenuEnabled()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks edits to column 1 before they are committed, and only while Reentrant is True. Text
    ''' that is only blanks, or that matches another row's name, is cancelled with a message.
    ''' </summary>
    Private Sub shtZoneNameSetting_ValueChanging(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs) Handles shtZoneNameSetting.ValueChanging
        Try
            If Not (shtZoneNameSetting.Reentrant AndAlso e.Position.Column = 1) Then
                Exit Sub
            End If

            Dim value As String = Convert.ToString(e.Value)

            ' An empty or Nothing value is let through without further checks.
            If String.IsNullOrEmpty(value) Then
                Exit Sub
            End If

            If String.IsNullOrEmpty(value.Trim()) Then
                ShowMessage(MessageId.SFC238, MessageBoxIcon.Exclamation, shtZoneNameSetting.ColumnHeaders(e.Position.Column).Caption)
                e.Cancel = True
                Exit Sub
            End If

            Dim str As String
            ' The comparison ignores case using the invariant culture, and the row being edited is
            ' skipped. For example, if row 5 holds "Lobby", typing "lobby" in row 2 is refused,
            ' while typing "Lobby" again in row 5 is allowed.
            For i = 0 To shtZoneNameSetting.MaxRows - 1
                If i = e.Position.Row Then
                    Continue For
                End If
                str = shtZoneNameSetting.GetText(1, i)
                If String.Equals(value, str, StringComparison.InvariantCultureIgnoreCase) Then
                    MessageManager.Show(MessageId.SFC277, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True
                    Return
                End If
            Next
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies a committed cell value into the row's ZoneNameEntity. For the number column, it also
    ''' passes the renumbering on to the monthly-report settings.
    ''' </summary>
    Private Sub shtZoneNameSetting_ValueChanged(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles shtZoneNameSetting.ValueChanged
        Try
            If Not shtZoneNameSetting.Reentrant Then
                Exit Sub
            End If

            ' 設定変更中状態
            IsEdited = True

            Dim entity As ZoneNameEntity = shtZoneNameSetting.Rows(e.Position.Row).Tag

            Select Case e.Position.Column
                Case 0

                    ' Builds a map from old to new zone numbers. Every row first maps to itself,
                    ' then the edited row's old number is pointed at the new one. For example,
                    ' rows numbered 1, 2 and 3 with row 2 changed to 5 give {1→1, 2→5, 3→3}.
                    Dim dic As New Dictionary(Of Integer, Integer)

                    For i = 0 To shtZoneNameSetting.MaxRows - 1
                        Dim z As ZoneNameEntity = shtZoneNameSetting.Rows(i).Tag
                        dic.Add(z.No, z.No)
                    Next

                    Dim oldValue As Integer = entity.No
                    Dim newValue As Integer = CInt(shtZoneNameSetting.GetValue(e.Position))

                    entity.No = newValue
                    dic(oldValue) = newValue

                    ' The combo index is cast straight to ZoneNameItems. The three monthly-report
                    ' modes remap through ChangeZoneNameItem(mode, dic), the tenant mode remaps
                    ' through ChangeMonthlyReportTenantNo, and other modes do no remap.
                    Dim mode As ZoneNameItems = CType(cmbZoneName.SelectedIndex, ZoneNameItems)

                    Select Case mode
                        Case ZoneNameItems.MonthlyReportSummary, ZoneNameItems.MonthlyReportZoneAggregation, ZoneNameItems.MonthlyReportDetail
                            ChangeZoneNameItem(mode, dic)
                        Case ZoneNameItems.MonthlyReportTenant ' 月報のテナント名を連動するよう対応
                            Dim zoneNameSheet As New ZoneNameSheets(shtZoneNameSetting, Settings, mode)
                            zoneNameSheet.ChangeMonthlyReportTenantNo(dic)
                    End Select
                Case 1
                    ' A name change also refreshes the tree labels.
                    entity.Name = shtZoneNameSetting.GetValue(e.Position)

                    ' ツリービューの表示を変更します。
                    UpdateTreeDisplay()

                Case 3
                    entity.MonthlyReportTenantNo = CInt(shtZoneNameSetting.GetValue(e.Position))

                Case 4 ' 一覧表示有効性
                    entity.ListDisplayValidity = CInt(shtZoneNameSetting.GetValue(e.Position))

                Case 2 ' 集計区分
                    entity.TallyClassification = CInt(shtZoneNameSetting.GetValue(e.Position))

            End Select

            ' Runs after any column update. The saved text is then cleared, so until EnterEdit or
            ' CellNotify stores new text, a rollback would put back an empty string.
            ChangeZoneNameItem()

            _oldActiveCellValue = String.Empty
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the cell text when editing starts; CellNotify uses it as the rollback value.
    ''' </summary>
    Private Sub shtZoneNameSetting_EnterEdit(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.EnterEditEventArgs) Handles shtZoneNameSetting.EnterEdit
        Try
            ' Enter キー押下時点の値を保持
            _oldActiveCellValue = shtZoneNameSetting.ActiveCell.Text
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles only notification kind 0 on column 1. The editor's MaxLength is applied as a UTF-8
    ''' byte limit while typing: if the text goes over it, the last accepted text is put back and
    ''' the caret moves back one place; otherwise the current text becomes the new rollback value.
    ''' </summary>
    Private Sub shtZoneNameSetting_CellNotify(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) Handles shtZoneNameSetting.CellNotify
        Try
            If e.Name <> CType(0, GrapeCity.Win.ElTabelleSheet.CellNotifyEvents) Then
                Exit Sub
            End If

            Select Case e.Position.Column
                Case 1
                    Dim txtEntry As String = shtZoneNameSetting.ActiveCell.Text
                    ' For example, with MaxLength 10, three Japanese characters of 3 bytes each (9
                    ' bytes) are kept, and a fourth (12 bytes) is undone. A MaxLength of 0 turns
                    ' the check off.
                    Dim txtByte As Integer = System.Text.Encoding.UTF8.GetByteCount(txtEntry)    'Return=2byte
                    Dim txtactiveCell As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor = CType(shtZoneNameSetting.ActiveCell.Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
                    If txtactiveCell.MaxLength > 0 AndAlso txtactiveCell.MaxLength < txtByte Then
                        Dim selectionStart As Integer = txtactiveCell.SelectionStart '記憶(wk)
                        shtZoneNameSetting.ActiveCell.Text = _oldActiveCellValue ' 前の値をセット
                        txtactiveCell.SelectionStart = selectionStart - 1 '　カーソル位置を以前の値に戻す
                    Else
                        _oldActiveCellValue = shtZoneNameSetting.ActiveCell.Text ' 編集中の値を保持
                    End If
            End Select
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the zone-name sheet for the chosen item. The selected index is used directly as a
    ''' ZoneNameItems value, so the combo order must match the enum order.
    ''' </summary>
    Private Sub cmbZoneName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbZoneName.SelectedIndexChanged
        Try
            Dim tabelle As New ZoneNameSheets(shtZoneNameSetting, Settings, CType(cmbZoneName.SelectedIndex, ZoneNameItems))
            tabelle.SetValue()

            ' ゾーン名設定用メニュー
            ChangeZoneMenuEnabled()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "デマンド入力データ関連"

    ''' <summary>
    ''' Applies the demand alarm setting chosen in DemandIndoorComboBox. IsEdited is set before the
    ''' call, so the flag is already True even if the call throws.
    ''' </summary>
    Private Sub DemandIndoorSetupActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemandIndoorSetupActionButton.Click
        Try
            ' 設定変更中状態
            IsEdited = True

            Dim tabelle As New DemandIndoorSheets(DemandIndoorSheet, Settings)
            tabelle.ChangeDemandAlarmSetting(Convert.ToInt32(DemandIndoorComboBox.SelectedValue))
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same call as the setup button but passes -1 in place of a combo value.
    ''' </summary>
    Private Sub DemandIndoorReleaseActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemandIndoorReleaseActionButton.Click
        Try
            ' 設定変更中状態
            IsEdited = True

            Dim tabelle As New DemandIndoorSheets(DemandIndoorSheet, Settings)
            tabelle.ChangeDemandAlarmSetting(-1)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the demand sheet on column 0.
    ''' </summary>
    Private Sub DemandIndoorSheet_NoHeaderClick(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs)
        Try
            Dim tabelle As New DemandIndoorSheets(DemandIndoorSheet, Settings)
            tabelle.Sort(0)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Header clicks sort by the clicked column for columns 0 to 4; column 5 and above are ignored.
    ''' </summary>
    Private Sub DemandIndoorSheet_HeaderClick(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs)
        Try
            If e.Column >= 5 Then
                Exit Sub
            End If
            Dim tabelle As New DemandIndoorSheets(DemandIndoorSheet, Settings)
            tabelle.Sort(e.Column)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "デマンド設定(外調)"

    ''' <summary>
    ''' Outdoor version of the indoor setup button: applies the combo value through
    ''' DemandOutdoorSheets after setting IsEdited.
    ''' </summary>
    Private Sub DemandOutdoorSetupActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemandOutdoorSetupActionButton.Click
        Try
            ' 設定変更中状態
            IsEdited = True

            Dim tabelle As New DemandOutdoorSheets(DemandOutdoorSheet, Settings)
            tabelle.ChangeDemandAlarmSetting(Convert.ToInt32(DemandOutdoorComboBox.SelectedValue))
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Outdoor release: passes -1 to ChangeDemandAlarmSetting.
    ''' </summary>
    Private Sub DemandOutdoorReleaseActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemandOutdoorReleaseActionButton.Click
        Try
            ' 設定変更中状態
            IsEdited = True

            Dim tabelle As New DemandOutdoorSheets(DemandOutdoorSheet, Settings)
            tabelle.ChangeDemandAlarmSetting(-1)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

#Region "制御連係設定関連"

    ''' <summary>
    ''' Runs before a control-link value is committed, and only while Reentrant is True.
    ''' CheckChangingValue runs first; an ApplicationException from it shows its message and cancels
    ''' the change. If the IO function is found to be in use, the user must confirm, and anything
    ''' other than OK cancels. For the IP column, the change is recorded together with the current
    ''' IsEdited value.
    ''' </summary>
    Private Sub ControlLinkSheet_ValueChanging(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs) Handles ControlLinkSheet.ValueChanging
        Try
            If Not ControlLinkSheet.Reentrant Then
                Exit Sub
            End If

            Dim sheets As New ControlLinkSheets(ControlLinkSheet, Settings)

            sheets.CheckChangingValue(e)

            ' IO機能が使用されている場合のメッセージ表示
            If sheets.CheckUsedIoFunction(e) Then
                If MessageManager.Show(MessageId.SFC201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' IPアドレス設定（交換機H/Oの、変更有無のチェックのため）
            If e.Position.Column = ControlLinkSettingColumns.DeviceIpAddress Then
                sheets.SetChangedIpAddress(e, ValueAttribute.GetValueAttribute(ControlLinkSettingColumns.DeviceIpAddress).ToString(), IsEdited)
            End If

        Catch ex As ApplicationException
            ShowApplicationException(ex)
            e.Cancel = True
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' After a value is committed, it is copied into the settings. A change in the DeviceObjectNo
    ''' or DeviceIpAddress column sets _isChangeControlIndoor; deleting rows sets the same flag.
    ''' </summary>
    Private Sub ControlLinkSheet_ValueChanged(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles ControlLinkSheet.ValueChanged
        Try
            If Not ControlLinkSheet.Reentrant Then
                Exit Sub
            End If

            Dim sheets As New ControlLinkSheets(ControlLinkSheet, Settings)

            '値の変更内容を設定に反映します。
            sheets.GetChangedValue(e.Position)

            Dim col As Integer = e.Position.Column

            Select Case col
                Case ControlLinkSettingColumns.DeviceObjectNo, ControlLinkSettingColumns.DeviceIpAddress        ' 機器種類、IOユニットアドレス設定が変更された場合
                    _isChangeControlIndoor = True
            End Select

            IsEdited = True
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' CheckAdd runs before Add. If it throws an ApplicationException, Add, the button refresh and
    ''' IsEdited are all skipped and only the message is shown.
    ''' </summary>
    Private Sub ControlLinkAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlLinkAddButton.Click
        Try
            Dim sheets As New ControlLinkSheets(ControlLinkSheet, Settings)

            ' 追加チェックの後、必要があれば追加します。
            sheets.CheckAdd()
            sheets.Add()

            ChangeControlCommunicationEnabled(ControlLinkDeleteButton, ControlLinkSheet)

            IsEdited = True
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least one selected row and a first confirmation. A second confirmation appears when
    ''' CheckRemove returns True. Cancelling either one leaves the sheet unchanged, and Finally
    ''' restores the cursor.
    ''' </summary>
    Private Sub ControlLinkDeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlLinkDeleteButton.Click
        Dim oldCursor As Cursor = Cursor.Current
        Try
            If ControlLinkSheet.GetSelectedRows.Length < 1 Then Exit Sub
            If MessageManager.Show(MessageId.SFC286, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            Dim sheets As New ControlLinkSheets(ControlLinkSheet, Settings)

            If sheets.CheckRemove Then
                If MessageManager.Show(MessageId.SFC201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                    Exit Sub
                End If
            End If

            sheets.Remove()

            ChangeControlCommunicationEnabled(ControlLinkDeleteButton, ControlLinkSheet)
            _isChangeControlIndoor = True
            IsEdited = True
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' Both CellClick and BlockSelected refresh whether the delete button is enabled, based on the
    ''' current selection.
    ''' </summary>
    Private Sub ControlLinkSheet_SelectChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlLinkSheet.CellClick, ControlLinkSheet.BlockSelected
        Try
            ChangeControlCommunicationEnabled(ControlLinkDeleteButton, ControlLinkSheet)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

End Class
