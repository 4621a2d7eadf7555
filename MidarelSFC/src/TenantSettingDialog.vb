' Lets the user keep a list of DemandEntity entries and assign the selected one to zones in a
' tree. All edits go to EditSettings, and values are copied into MasterSettings only when the user
' saves. Each tree node's Tag holds a ZoneComponent. Clicking a node assigns or clears the
' selected demand on that zone and its data descendants through ChangeDemand, then
' ChangeParentDemand reconciles each ancestor from its child composites. After each change,
' ShowDemandInfomation repaints check state, colour and icon of every built node from the data,
' while IsEdited drives the save controls and _isRun mutes it during programmatic combo changes.
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control

Public Class TenantSettingDialog
    Inherits BaseWindow

#Region "プロパティー"
    ''' <summary>
    ''' Handed to each DemandNameSettingDialog opened for adding or renaming a demand.
    ''' </summary>
    Private _systemDefault As Midarel.SFC.Entity.SystemModelDefault
    Public Property SystemDefault() As Midarel.SFC.Entity.SystemModelDefault
        Get
            Return _systemDefault
        End Get
        Set(ByVal value As Midarel.SFC.Entity.SystemModelDefault)
            _systemDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Target of Save: it receives a cloned demand collection and the per-zone values copied by
    ''' position from EditSettings; nothing else in this form writes to it.
    ''' </summary>
    Private _masterSettings As Settings
    Public Property MasterSettings() As Settings
        Get
            Return _masterSettings
        End Get
        Set(ByVal value As Settings)
            _masterSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Working settings the form binds to and changes in place; node Tags and the demand combo's
    ''' data source are objects of this instance, so every edit lands here before Save.
    ''' </summary>
    Private _editSettings As Settings
    Public Property EditSettings() As Settings
        Get
            Return _editSettings
        End Get
        Set(ByVal value As Settings)
            _editSettings = value
        End Set
    End Property
#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' Unsaved-change flag, read on closing to decide whether to ask before discarding.
    ''' </summary>
    Private _isEdited As Boolean = False
    ''' <summary>
    ''' Becomes True once Save runs and stays True, so closing reports OK even if later edits were
    ''' discarded.
    ''' </summary>
    Private _isUpdated As Boolean = False
    ''' <summary>
    ''' While True the IsEdited setter does nothing; it is set around programmatic combo changes so
    ''' the events they raise cannot mark the form dirty.
    ''' </summary>
    Private _isRun As Boolean = False
#End Region

#Region "プライベート・プロパティー"
    ''' <summary>
    ''' Setting this also enables or disables both save controls so the flag and the toolbar stay in
    ''' step; an assignment made while _isRun is True is dropped entirely, UI included.
    ''' </summary>
    Private Property IsEdited() As Boolean
        Get
            Return _isEdited
        End Get
        Set(ByVal value As Boolean)
            'Selectのイベント中は動作しない。
            If _isRun = True Then Return

            'フラグ設定。
            _isEdited = value

            'UIの制御。
            Me.FileSaveToolStripMenuItem.Enabled = value
            Me.tsbSave.Enabled = value
        End Set
    End Property
#End Region

#Region "イベント"
    ''' <summary>
    ''' [フォームの閉じており中]
    ''' </summary>
    Private Sub TenantSettingDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        '未保存なら確認。
        If Me.IsEdited = False Then Return
        ' Yes saves through the toolbar handler and lets the close continue, No closes and
        ' discards, Cancel keeps the form open; a save error is shown by that handler and does not
        ' stop the close.
        Select Case Me.MessageManager.Show(402, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case System.Windows.Forms.DialogResult.Cancel
                e.Cancel = True
            Case System.Windows.Forms.DialogResult.Yes
                Me.tsbSave_Click(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' [フォームが閉じた後]
    ''' </summary>
    Private Sub TenantSettingDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Reports OK to the caller only when Save ran at least once, so the caller can tell
        ' whether MasterSettings was changed.
        Try
            '請求先や集計区分が変更されたらOKで閉じる。
            If Me._isUpdated = True Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [保存]
    ''' </summary>
    Private Sub FileSaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSaveToolStripMenuItem.Click

        Try
            Me.Save()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [閉じる]
    ''' </summary>
    Private Sub FileExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExitToolStripMenuItem.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' [新規追加]
    ''' </summary>
    Private Sub TreeAppendToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeAppendToolStripMenuItem.Click

        ' The menu items call the toolbar handlers so both paths share one try/catch wrapper.
        Me.tsbAppend_Click(sender, e)
    End Sub

    ''' <summary>
    ''' [編集]
    ''' </summary>
    Private Sub TreeEditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeEditToolStripMenuItem.Click

        Me.tsbEdit_Click(sender, e)
    End Sub

    ''' <summary>
    ''' [削除]
    ''' </summary>
    Private Sub TreeDeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeDeleteToolStripMenuItem.Click

        Me.tsbDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' [バージョン情報]
    ''' </summary>
    Private Sub HelpVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpVersionToolStripMenuItem.Click
        Using dialog As New SplashWindow()
            dialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' [保存]
    ''' </summary>
    Private Sub tsbSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSave.Click

        Try
            Me.Save()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [新規追加]
    ''' </summary>
    Private Sub tsbAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAppend.Click

        Try
            Me.AppendDemand()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [編集]
    ''' </summary>
    Private Sub tsbEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEdit.Click

        Try
            Me.EditDemand()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [削除]
    ''' </summary>
    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click

        Try
            Me.DeleteDemand()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [閉じる]
    ''' </summary>
    Private Sub tsbExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExit.Click

        'フォームを閉じる。
        Me.Close()
    End Sub

    ''' <summary>
    ''' [コンボボックスの選択が変更された]
    ''' </summary>
    Private Sub cmbDemandList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDemandList.SelectedIndexChanged

        Try
            'メニュー項目の制御。
            If Me.cmbDemandList.SelectedIndex < 0 Then
                Me.TreeEditToolStripMenuItem.Enabled = False
                Me.TreeDeleteToolStripMenuItem.Enabled = False
                Me.tsbEdit.Enabled = False
                Me.tsbDelete.Enabled = False
                'UIの制御。
                Me.cmbTallyClassification.SelectedIndex = 1
                Me.cmbTallyClassification.Enabled = False
            Else
                Me.TreeEditToolStripMenuItem.Enabled = True
                Me.TreeDeleteToolStripMenuItem.Enabled = True
                Me.tsbEdit.Enabled = True
                Me.tsbDelete.Enabled = True
                'UIの制御。
                Me.cmbTallyClassification.Enabled = True
                ' Moving the tally combo fires its SelectedIndexChanged, which writes to zones and
                ' sets IsEdited; _isRun mutes the flag so merely selecting a demand does not count
                ' as an edit. TallyClassification is one-based against combo indexes, e.g. 2
                ' selects index 1.
                Me._isRun = True
                Dim save As Boolean = Me.IsEdited
                Dim entity As DemandEntity = Me.cmbDemandList.SelectedValue
                Me.cmbTallyClassification.SelectedIndex = entity.TallyClassification - 1
                Me._isRun = False
                ' Reassigning the saved value refreshes the save controls after the muted section;
                ' the flag itself did not change.
                Me.IsEdited = save
            End If
            'ノードの情報を設定。
            Me.ShowDemandInfomation()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [コンボボックスの選択が変更された]
    ''' </summary>
    Private Sub cmbTallyClassification_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTallyClassification.SelectedIndexChanged

        Try
            ' Only with a demand selected: the new value is stored on the demand and pushed, from
            ' the root down, to every zone whose DemandNo equals that demand's No.
            If Me.cmbDemandList.SelectedIndex >= 0 Then
                '集計区分が変更された場合、変更する。
                Dim entity As DemandEntity = Me.cmbDemandList.SelectedValue
                entity.TallyClassification = Me.cmbTallyClassification.SelectedValue
                Me.ChangeTallyClassification(Me.ZoneTreeView.Nodes(0))
            End If
            'ノードの情報を設定。
            Me.ShowDemandInfomation()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [コンボボックスの選択が変更された]
    ''' </summary>
    Private Sub cmbSubTotalLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSubTotalLevel.SelectedIndexChanged

        Try

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' [ノードのクリック]
    ''' </summary>
    Private Sub ZoneTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ZoneTreeView.NodeMouseClick

        Try
            '選択しているノードが適用範囲外なら終了。
            If e.Node.ForeColor = SystemColors.GrayText Then Return
            'チェックで外れる場合、機種が選択されていなかったら終了。
            If e.Node.Checked = False AndAlso (Me.cmbDemandList.SelectedIndex < 0 OrElse Me.cmbTallyClassification.SelectedIndex < 0) Then Return
            ' Only clicks on the label or icon toggle; clicks on the expand glyph or empty row
            ' space change nothing.
            Dim hti As TreeViewHitTestInfo = Me.ZoneTreeView.HitTest(e.Location)
            '何もないところをクリックしても反応しない。
            If hti.Location = TreeViewHitTestLocations.Label OrElse hti.Location = TreeViewHitTestLocations.Image Then
                'チェック状態を反転。
                e.Node.Checked = Not (e.Node.Checked)
                'ちらつき抑制のため。
                Me.ZoneTreeView.BeginUpdate()
                'データ反映。
                Me.ChangeDemand(e.Node)        '自身
                Me.ChangeParentDemand(e.Node)    '上位階層
                'ノードの情報を設定。
                Me.ShowDemandInfomation()
                'フラグ設定。
                Me.IsEdited = True
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            'ちらつき抑制のため。
            Me.ZoneTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' [ノードのチェック状態を変更する前]
    ''' </summary>
    Private Sub ZoneTreeView_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ZoneTreeView.BeforeCheck

    End Sub

    ''' <summary>
    ''' [ノードのチェック状態が変更された]
    ''' </summary>
    Private Sub ZoneTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ZoneTreeView.AfterCheck

    End Sub

    ''' <summary>
    ''' [ノードが展開されるの前]
    ''' </summary>
    Private Sub ZoneTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ZoneTreeView.BeforeExpand

        Try
            'ちらつき抑制のため。
            Me.ZoneTreeView.BeginUpdate()

            '子ノードの追加。
            e.Node.Nodes.Clear()
            ' Children are rebuilt on every expand, replacing the empty placeholder GetChild adds.
            ' The whole tree is then repainted because new nodes start with no check state or
            ' icon.
            e.Node.Nodes.AddRange(Me.GetChild(e.Node))

            'ノードの情報を設定。
            Me.ShowDemandInfomation()
        Catch ex As Exception
            Me.ShowApplicationException(ex)
        Finally
            'ちらつき抑制のため。
            Me.ZoneTreeView.EndUpdate()
        End Try
    End Sub
#End Region

#Region "プライベート・メソッドー"
    ''' <summary>
    ''' [請求先の追加]
    ''' </summary>
    Private Sub AppendDemand()

        'ダイアログの表示。
        Using dialog As New DemandNameSettingDialog()
            dialog.SystemDefault = Me.SystemDefault
            ' Cancelling the dialog leaves the list unchanged.
            If dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return

            '名前の検査。
            For Each demand As DemandEntity In Me.EditSettings.DemandCollection.Demands
                ' A name that exactly matches an existing one, case included, ends the add with no
                ' message. Otherwise the new entry gets No = Count + 1, e.g. 3 with two existing
                ' entries, so No stays position plus one.
                If String.Equals(demand.Name, dialog.DemandName) Then Return   '同じなら終了。
            Next demand

            '新しい要求の作成。
            Dim add As New DemandEntity((Me.EditSettings.DemandCollection.Demands.Count + 1), dialog.DemandName)

            '要求の登録。
            Me.EditSettings.DemandCollection.Demands.Add(add)
        End Using

        'コンボボックスの更新と選択。
        Me.UpdateDemandList()
        ' Resetting to -1 first guarantees a SelectedIndexChanged for the new last item, which
        ' refreshes the menus, the tally combo and the tree.
        Me.cmbDemandList.SelectedIndex = -1
        Me.cmbDemandList.SelectedIndex = (Me.cmbDemandList.Items.Count - 1)

        '編集されたとマーク。
        Me.IsEdited = True
    End Sub

    ''' <summary>
    ''' [初期化]
    ''' </summary>
    Protected Overrides Sub Initialize()

        ' Base initialization runs first; the code below needs the tree's root node to exist
        ' already.
        MyBase.Initialize()

        '---コントロールの初期化---
        '集計区分。
        Me.cmbTallyClassification.SelectedIndex = 0

        'ツリー。
        Me.ZoneTreeView.Nodes(0).Tag = Me.EditSettings.ZoneSetting
        ' The root node wraps the ZoneSetting itself, and only its first layer of children is
        ' built now; deeper layers come from BeforeExpand.
        Me.ZoneTreeView.Nodes(0).Text = Me.EditSettings.ZoneSetting.ToString()
        Me.ZoneTreeView.Nodes(0).Nodes.AddRange(Me.GetChild(Me.ZoneTreeView.Nodes(0)))
        Me.ZoneTreeView.SelectedNode = Me.ZoneTreeView.Nodes(0)
        Me.ZoneTreeView.TopNode = Me.ZoneTreeView.Nodes(0)

        '小計レベル。
        Me.cmbSubTotalLevel.DisplayMember = "Name"
        ' The stored level is one-based and is applied only when it is within the item count. For
        ' example, level 3 with four items selects index 2, while level 5 leaves the binding's
        ' default selection.
        Me.cmbSubTotalLevel.DataSource = Me.EditSettings.LevelSetting.EnableLevelCollection
        If Me.EditSettings.LevelSetting.SubTotalLevel <= Me.cmbSubTotalLevel.Items.Count Then Me.cmbSubTotalLevel.SelectedIndex = Me.EditSettings.LevelSetting.SubTotalLevel - 1

        '請求先リスト。
        Me.cmbDemandList.DisplayMember = "Name"
        ' Binding the list selects its first entry, which runs cmbDemandList_SelectedIndexChanged
        ' and paints the tree for that demand.
        Me.cmbDemandList.DataSource = Me.EditSettings.DemandCollection.Demands

        'フラグの設定。
        Me.IsEdited = False
    End Sub

    ''' <summary>
    ''' [要求の情報をクリアする]
    ''' </summary>
    Private Sub ClearDemandInfomation(ByVal demand As DemandEntity, ByVal node As Windows.Forms.TreeNode)

        '区画でなければ終了。
        If Not TypeOf node.Tag Is ZoneComposite Then Return

        '要素があるなら、要素を検索して、要素の持たない場所を割り当てる。
        Me.ClearDemandInfomation(demand, CType(node.Tag, ZoneComponent))
    End Sub

    ''' <summary>
    ''' [要求の情報をクリアする]
    ''' </summary>
    Private Sub ClearDemandInfomation(ByVal demand As DemandEntity, ByVal zone As ZoneComponent)

        ' Zones holding the deleted demand are reset to unassigned, and zones holding a higher
        ' number move down by one. So after deleting No 2, a zone with No 3 becomes 2 and still
        ' points at the same entry. The node overload starts this only when the node's Tag is a
        ' ZoneComposite.
        If zone.DemandNo = demand.No Then
            zone.DemandNo = 0
            zone.TallyClassification = TallyClassifications.None
            zone.SubTotalZoneLevel = 1
        ElseIf zone.DemandNo > demand.No Then
            '小さいほうに一つずらす。
            zone.DemandNo -= 1
        End If

        '下位の階層を調整。
        If TypeOf zone Is ZoneComposite Then
            For Each child As ZoneComponent In CType(zone, ZoneComposite).Children
                ' This walks the data children, so it also reaches indoor units and zones without a node.
                Me.ClearDemandInfomation(demand, child)
            Next child
        End If
    End Sub

    ''' <summary>
    ''' [要求の設定を行う]
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    Private Sub ChangeDemand(ByVal node As Windows.Forms.TreeNode)

        'データの取得。
        Dim zone As ZoneComponent = node.Tag

        ' The node's new Checked state is passed as isClear: True assigns and False clears.
        Me.ChangeDemand(zone, node.Checked)
    End Sub

    ''' <summary>
    ''' [要求の設定を行う]
    ''' </summary>
    ''' <param name="zone">対象の区画</param>
    ''' <param name="isClear">消去ならTrue</param>
    Private Sub ChangeDemand(ByVal zone As ZoneComponent, ByVal isClear As Boolean)

        ' Needs a selected demand, because its No is read in both branches.
        Dim demand As DemandEntity = Me.cmbDemandList.SelectedValue

        ' A zone owned by a different demand is skipped, never overwritten or cleared, though its
        ' children are still visited. A newly assigned zone also takes the current tally class and
        ' the subtotal combo index plus one as its level.
        If isClear = True Then
            '消去の場合。
            If zone.DemandNo = 0 OrElse zone.DemandNo = demand.No Then
                '請求先号機が未設定(0)なので設定および、設定済みなので設定後に処理。
                zone.DemandNo = demand.No
                zone.TallyClassification = Me.cmbTallyClassification.SelectedValue
                zone.SubTotalZoneLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
            End If
        Else
            '追加の場合。
            If zone.DemandNo = 0 OrElse zone.DemandNo = demand.No Then
                '請求先号機が未設定(0)なので設定済みの物を初期化。
                zone.DemandNo = 0
                ' Unassigned means DemandNo 0, TallyClassifications.None and level 1, the same
                ' reset used when a demand is deleted.
                zone.TallyClassification = TallyClassifications.None
                zone.SubTotalZoneLevel = 1
            End If
        End If

        '区画の場合は下位階層も調査する。
        If TypeOf zone Is ZoneComposite Then
            Dim composite As ZoneComposite = CType(zone, ZoneComposite)
            ' Recursion follows the data children, including items that have no tree node.
            For Each child As ZoneComponent In composite.Children
                Me.ChangeDemand(child, isClear)
            Next
        End If
    End Sub

    ''' <summary>
    ''' [上位階層の要求の設定を行う]
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    Private Sub ChangeParentDemand(ByVal node As Windows.Forms.TreeNode)

        'データの取得。
        Dim zone As ZoneComponent = node.Tag

        Me.ChangeParentDemand(zone, node.Checked)
    End Sub

    ''' <summary>
    ''' [上位階層の要求の設定を行う]
    ''' </summary>
    ''' <param name="zone">対象の区画</param>
    ''' <param name="isClear">消去ならTrue</param>
    Private Sub ChangeParentDemand(ByVal zone As ZoneComponent, ByVal isClear As Boolean)

        '区画の場合のみ対応。
        If TypeOf zone IsNot ZoneComposite Then Return

        '指定した区画。
        Dim composite As ZoneComposite = CType(zone, ZoneComposite)
        '上位区画範囲。
        Dim parent As ZoneComposite = Me.EditSettings.ZoneSetting.GetZone(composite)
        '親がいないなら終了。
        If parent Is Nothing Then Return
        '上位階層に対して親区画が設定されているか？
        Dim isMix As Boolean = False
        ' head is the first child composite with any assignment, and isMix turns True as soon as
        ' another assigned child composite differs from it; indoor units and unassigned composites
        ' are ignored. For example, children A (No 1), B (0) and C (2) give head A and isMix True.
        Dim head As ZoneComposite = Nothing
        For Each child As ZoneComponent In parent.Children
            If TypeOf child Is ZoneComposite AndAlso child.DemandNo <> 0 Then
                '要素がある場合のみ対応。最初の要求を保持。
                If head Is Nothing Then
                    head = CType(child, ZoneComposite)
                End If
                '要求が違えばmixブラグを立てる。
                If head.DemandNo <> child.DemandNo Then
                    isMix = True
                    Exit For
                End If
            End If
        Next

        ' When assigning, the parent copies head's values if it is unassigned, already matches
        ' head, or its assigned children all agree. When clearing, a parent with no assigned child
        ' composite is reset; otherwise it takes head's values, so clearing A in the example above
        ' makes C the head and sets the parent to No 2.
        If isClear = True Then
            '消去の場合。
            If parent.DemandNo = 0 OrElse parent.DemandNo = head.DemandNo OrElse isMix = False Then
                '請求先号機が未設定(0)なので設定および、設定済みなので設定後に処理。
                parent.DemandNo = head.DemandNo
                parent.TallyClassification = head.TallyClassification
                parent.SubTotalZoneLevel = head.SubTotalZoneLevel
            End If
        Else
            '追加の場合。
            If head Is Nothing = True Then
                '請求先号機が未設定(0)なので設定済みの物を初期化。
                parent.DemandNo = 0
                parent.TallyClassification = TallyClassifications.None
                parent.SubTotalZoneLevel = 1
            Else
                '要素がある場合は設定。
                parent.DemandNo = head.DemandNo
                parent.TallyClassification = head.TallyClassification
                parent.SubTotalZoneLevel = head.SubTotalZoneLevel
            End If
        End If

        '同区画全てに適用。
        For Each child As ZoneComponent In parent.Children
            ' Indoor units directly under the parent get the same assign or clear as the clicked
            ' zone, through ChangeDemand, so units of other demands are left alone. The walk then
            ' repeats one level up until GetZone returns Nothing.
            If TypeOf child Is IndoorSetting Then
                Me.ChangeDemand(child, isClear)
            End If
        Next child

        '上位に対して実行する。
        Me.ChangeParentDemand(parent, isClear)
    End Sub

    ''' <summary>
    ''' [要求の設定を行う]
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    Private Sub ChangeSubTotalLevel(ByVal node As Windows.Forms.TreeNode)

        'データの取得。
        Dim zone As ZoneComponent = node.Tag

        Me.ChangeSubTotalLevel(zone)
    End Sub

    ''' <summary>
    ''' [小計レベルの設定を行う]
    ''' </summary>
    ''' <param name="zone">対象の区画</param>
    Private Sub ChangeSubTotalLevel(ByVal zone As ZoneComponent)

        '指定した区分と一致しているか？
        Dim demand As DemandEntity = Me.cmbDemandList.SelectedValue
        ' Only zones whose DemandNo equals the selected demand's No take the subtotal combo index
        ' plus one; recursion covers every data descendant and sets IsEdited at each level.
        If zone.DemandNo = demand.No Then
            zone.SubTotalZoneLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
        End If

        '区画の場合は下位階層も調査する。
        If TypeOf zone Is ZoneComposite Then
            Dim composite As ZoneComposite = CType(zone, ZoneComposite)
            For Each child As ZoneComponent In composite.Children
                Me.ChangeSubTotalLevel(child)
            Next
        End If

        '編集フラグ設定。
        Me.IsEdited = True
    End Sub

    ''' <summary>
    ''' [要求の設定を行う]
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    Private Sub ChangeTallyClassification(ByVal node As Windows.Forms.TreeNode)

        'データの取得。
        Dim zone As ZoneComponent = node.Tag

        Me.ChangeTallyClassification(zone)
    End Sub

    ''' <summary>
    ''' [集計区分の設定を行う]
    ''' </summary>
    ''' <param name="zone">対象の区画</param>
    Private Sub ChangeTallyClassification(ByVal zone As ZoneComponent)

        '指定した区分と一致しているか？
        Dim demand As DemandEntity = Me.cmbDemandList.SelectedValue
        ' Same walk as the subtotal version but copies the tally combo's SelectedValue. IsEdited
        ' is set at every level, which _isRun suppresses while a demand selection is being shown.
        If zone.DemandNo = demand.No Then
            zone.TallyClassification = Me.cmbTallyClassification.SelectedValue
        End If

        '区画の場合は下位階層も調査する。
        If TypeOf zone Is ZoneComposite Then
            Dim composite As ZoneComposite = CType(zone, ZoneComposite)
            For Each child As ZoneComponent In composite.Children
                Me.ChangeTallyClassification(child)
            Next
        End If

        '編集フラグ設定。
        Me.IsEdited = True
    End Sub

    ''' <summary>
    ''' [削除]
    ''' </summary>
    Private Sub DeleteDemand()

        '選択のチェック。
        If Me.cmbDemandList.SelectedIndex < 0 Then Return

        'MessageCode:301="選択している請求先を削除してもよろしいですか？",,Question,OKCancel,2
        If Me.MessageManager.Show(301, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.OK Then Return

        ' Zones are renumbered before the demand leaves the list, then later demands shift down,
        ' so No stays position plus one. For example, deleting No 2 from 1, 2, 3 leaves 1 and the
        ' former 3 as 2.
        Try
            'ちらつき抑制のため。
            Me.ZoneTreeView.BeginUpdate()

            '選択している要求を削除する。
            Dim demand As DemandEntity = Me.cmbDemandList.SelectedValue
            ' Starting at the root node walks the whole zone data.
            Me.ClearDemandInfomation(demand, Me.ZoneTreeView.Nodes(0))
            Me.EditSettings.DemandCollection.Demands.Remove(demand)

            '後続のNoを調整。
            For Each data As DemandEntity In Me.EditSettings.DemandCollection.Demands
                If data.No > demand.No Then data.No -= 1
            Next data

            '選択位置の記憶。
            Dim save As Integer = Me.cmbDemandList.SelectedIndex

            'コンボボックスの更新と選択。
            Me.UpdateDemandList()
            ' After -1 forces a change event, the same index is selected again and now shows the
            ' entry that followed the deleted one. If the last entry was deleted, the new last is
            ' chosen, and an empty list stays unselected with edit and delete disabled.
            Me.cmbDemandList.SelectedIndex = -1
            If Me.cmbDemandList.Items.Count > save Then
                Me.cmbDemandList.SelectedIndex = save
            ElseIf Me.cmbDemandList.Items.Count > 0 Then
                Me.cmbDemandList.SelectedIndex = Me.cmbDemandList.Items.Count - 1
            End If

            '編集されたとマーク。
            Me.IsEdited = True

        Finally
            'ちらつき抑制のため。
            Me.ZoneTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' [編集]
    ''' </summary>
    Private Sub EditDemand()

        'ダイアログの表示。
        Dim index As Integer
        Using dialog As New DemandNameSettingDialog()
            dialog.SystemDefault = Me.SystemDefault
            ' Needs a selected demand; the edit controls are enabled only when one is.
            Dim base As DemandEntity = CType(Me.cmbDemandList.SelectedValue, DemandEntity)
            dialog.DemandName = base.Name
            ' Cancelling, or confirming the unchanged name, ends without marking an edit.
            If dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK OrElse String.Equals(base.Name, dialog.DemandName) Then Return

            '名前の検査。
            For Each demand As DemandEntity In Me.EditSettings.DemandCollection.Demands
                ' A new name that matches any existing name ends the rename with no message; the
                ' entity's own name cannot match here because the unchanged case already returned.
                If String.Equals(demand.Name, dialog.DemandName) Then Return   '同じなら終了。
            Next demand

            '請求先の設定。
            base.Name = dialog.DemandName
        End Using

        '選択していたインデックスを待避。
        index = Me.cmbDemandList.SelectedIndex

        'コンボボックスの更新と選択。
        Me.UpdateDemandList()
        ' The index is restored after the refresh so the renamed entry stays selected and the
        ' combo shows its new text.
        Me.cmbDemandList.SelectedIndex = index

        '編集されたとマーク。
        Me.IsEdited = True
    End Sub

    ''' <summary>
    ''' [子の取得]
    ''' </summary>
    Private Function GetChild(ByVal node As Windows.Forms.TreeNode) As Windows.Forms.TreeNode()

        '変数の定義。
        Dim nodes As New List(Of Windows.Forms.TreeNode)()
        Dim list As New List(Of Windows.Forms.TreeNode)()

        '親の取得。
        Dim parent As ZoneComponent = CType(node.Tag, ZoneComposite)
        ' Only composite children get nodes; other children, such as indoor units, stay off the
        ' tree.
        If TypeOf parent Is ZoneComposite Then
            '区画の場合全てを追加。
            Dim zone As ZoneComposite = CType(parent, ZoneComposite)

            '子区画の追加。
            For Each child As ZoneComponent In zone.Children
                Dim newNode As New Windows.Forms.TreeNode()
                newNode.Text = child.ToString()
                newNode.Tag = child
                If TypeOf child Is ZoneComposite Then
                    ' A child is added only when its depth, node.Level + 1, does not exceed
                    ' LevelSetting.SubTotalLevel. With level 2, the root's children (depth 1) and
                    ' grandchildren (depth 2) appear and nothing deeper. A composite whose
                    ' GetZoneList has more than one entry gets an empty placeholder child so the
                    ' expand glyph shows, and BeforeExpand replaces it.
                    Dim target As ZoneComposite = CType(child, ZoneComposite)
                    '選択したい階層より下位なら追加。
                    If node.Level + 1 <= Me.EditSettings.LevelSetting.SubTotalLevel Then
                        '追加先のある区画の場合はダミーを設定。
                        If target.GetZoneList.Count > 1 Then newNode.Nodes.Add(String.Empty)
                        nodes.Add(newNode)
                    End If
                Else
                    '追加しない場合。
                End If
            Next
        End If
        '後方に追加。
        nodes.AddRange(list)

        '配列を返す。
        Return nodes.ToArray()
    End Function

    ''' <summary>
    ''' [保存]
    ''' </summary>
    Private Sub Save()

        '請求先リストのデータ参照は危険なため複製をコピーする。
        Me.MasterSettings.DemandCollection = Me.EditSettings.DemandCollection.Clone()

        '区画情報を再設定。
        Dim masterZoneList As List(Of ZoneComposite) = Me.MasterSettings.ZoneSetting.GetZoneList()
        Dim editZoneList As List(Of ZoneComposite) = Me.EditSettings.ZoneSetting.GetZoneList()
        ' Values are copied by position, so both ZoneSetting trees must list their zones, and
        ' below their indoor units, in the same order, with the edit lists at least as long as the
        ' master lists.
        For index As Integer = 0 To masterZoneList.Count - 1
            masterZoneList(index).DemandNo = editZoneList(index).DemandNo
            masterZoneList(index).TallyClassification = editZoneList(index).TallyClassification
            masterZoneList(index).SubTotalZoneLevel = editZoneList(index).SubTotalZoneLevel
        Next index
        '室内機設定を再設定。
        Dim masterIndoorList As List(Of IndoorSetting) = Me.MasterSettings.ZoneSetting.GetIndoorList()
        Dim editIndoorList As List(Of IndoorSetting) = Me.EditSettings.ZoneSetting.GetIndoorList()
        For index As Integer = 0 To masterIndoorList.Count - 1
            masterIndoorList(index).DemandNo = editIndoorList(index).DemandNo
            masterIndoorList(index).TallyClassification = editIndoorList(index).TallyClassification
            masterIndoorList(index).SubTotalZoneLevel = editIndoorList(index).SubTotalZoneLevel
        Next index

        '請求先リストのデータ参照は危険なため複製をコピーする。
        Me.MasterSettings.DemandCollection = Me.EditSettings.DemandCollection.Clone()

        'フラグの設定。
        Me.IsEdited = False
        ' _isUpdated makes FormClosed return OK, and IsEdited False disables save until the next
        ' change.
        Me._isUpdated = True
    End Sub

    ''' <summary>
    ''' [請求先の情報を表示する]
    ''' </summary>
    Private Sub ShowDemandInfomation()

        ' Passes Nothing when no DemandEntity is selected, so nodes are painted from their own
        ' assignment and none is grayed by the other-owner test.
        If Me.cmbDemandList.SelectedValue Is Nothing = False AndAlso _
            TypeOf Me.cmbDemandList.SelectedValue Is DemandEntity Then
            Dim demand As DemandEntity = Me.cmbDemandList.SelectedValue
            Me.ShowDemandInfomation(Me.ZoneTreeView.Nodes(0), demand)
        Else
            Me.ShowDemandInfomation(Me.ZoneTreeView.Nodes(0), Nothing)
        End If

    End Sub

    ''' <summary>
    ''' [要求の情報を表示する]
    ''' </summary>
    ''' <param name="node">対象のノード</param>
    ''' <param name="demand">要求データ</param>
    Private Sub ShowDemandInfomation(ByVal node As Windows.Forms.TreeNode, ByVal demand As DemandEntity)

        '不整合などのチェック。
        If Not TypeOf node.Tag Is ZoneComponent Then Return

        '設定の取得。
        Dim zone As ZoneComponent = node.Tag

        ' An assigned zone shows checked with its owning demand's name as tooltip, looked up at
        ' DemandNo - 1, which relies on No matching position plus one.
        If zone.DemandNo <> 0 Then
            '情報が設定されているなら。
            node.Checked = True
            node.ToolTipText = Me.EditSettings.DemandCollection.Demands(zone.DemandNo - 1).Name
            node.ImageKey = "on"
        Else
            node.Checked = False
            node.ToolTipText = String.Empty
            node.ImageKey = "off"
        End If
        ' A zone owned by a different demand than the selected one is grayed with the "none" icon,
        ' which also makes NodeMouseClick ignore it.
        If demand Is Nothing = False AndAlso zone.DemandNo <> 0 AndAlso zone.DemandNo <> demand.No Then
            '他の機種が情報を持っていたら選択できない。
            node.ForeColor = SystemColors.GrayText
            node.ImageKey = "none"
        Else
            node.ForeColor = SystemColors.WindowText
        End If

        '配下に矛盾する設定があればすべて要求の設定が無い扱い。
        If TypeOf zone Is ZoneComposite Then
            Dim composite As ZoneComposite = CType(zone, ZoneComposite)
            '最初の項目の要求と異なるのがあればOK。
            Dim isDifferent As Boolean = False
            '指定要求の設定があればOK。
            Dim isRequired As Boolean = False
            ' Every nested composite except the node's own is compared with the first direct
            ' child's DemandNo; two different nonzero numbers mark a conflict, and isRequired
            ' notes whether the selected demand appears anywhere below. For example, a first child
            ' with No 1, a nested zone with No 2 and selected demand 2 give a checked, gray node
            ' with the "mix" icon.
            For Each child As ZoneComposite In composite.GetZoneList
                If child Is composite = True Then
                    Continue For
                Else
                    If isDifferent = False AndAlso composite.Children(0).DemandNo <> child.DemandNo AndAlso _
                        composite.Children(0).DemandNo <> 0 AndAlso child.DemandNo <> 0 Then
                        isDifferent = True
                    End If
                    If isRequired = False AndAlso demand Is Nothing = False AndAlso child.DemandNo = demand.No Then
                        isRequired = True
                    End If
                End If
            Next child
            If isDifferent = True Then
                '同じ請求先を持たないなら選択不可。
                node.Checked = True
                node.ForeColor = SystemColors.GrayText
                If isRequired = True Then
                    node.ImageKey = "mix"
                Else
                    node.ImageKey = "none"
                End If
            End If
        End If

        '下位を処理する。
        node.SelectedImageKey = node.ImageKey
        ' The selected-state icon mirrors the normal one. Recursion covers only nodes already
        ' built, and placeholder nodes have no ZoneComponent Tag, so they return at the first
        ' check.
        For Each child As Windows.Forms.TreeNode In node.Nodes
            Me.ShowDemandInfomation(child, demand)
        Next child
    End Sub

    ''' <summary>
    ''' [要求リストの更新]
    ''' </summary>
    Private Sub UpdateDemandList()

        'コンボボックスの更新と選択。
        With DirectCast(Me.cmbDemandList.BindingContext(Me.EditSettings.DemandCollection.Demands), CurrencyManager)
            ' Refresh makes the combo read the list again after items are added, removed or renamed
            ' (suspending and then resuming binding alone does not under Mono).
            .SuspendBinding()
            .ResumeBinding()
            .Refresh()
        End With
    End Sub
#End Region

End Class
