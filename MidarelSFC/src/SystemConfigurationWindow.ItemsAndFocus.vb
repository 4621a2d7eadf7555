' Keeps the configuration window's grids, tab pages, menus and zone tree in step with the current
' Settings. Each routine builds a short-lived sheet helper (OutdoorSheets, IndoorSheets,
' AddressSheets and others) over one of the window's grids and Settings, then asks it to refresh
' rows, names or numbering. Several of these refreshes are wrapped in BeginUpdate/EndUpdate inside
' Try/Finally. Which work runs depends mostly on Settings.SystemType, and for BACnet also on
' ServerType. On web-based system types, zone editing adds or removes ZoneComposite objects and
' their tree nodes together, then reloads the indoor sheet and renumbers model IDs, while the
' focus routines move to the tab holding a sheet or to the tree node holding a zone.
Imports Midarel.SFC.Resources.Sheets
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " ChangeXXX "

    ''' <summary>
    ''' Change interface item.
    ''' </summary>
    Private Sub ChangeInterfaceItem()

        ' Outdoor rows are refreshed for every system type before any zone check, so they update
        ' even when the indoor pass below is skipped. Each row index from 0 to MaxRows - 1 is
        ' visited, so an empty sheet runs no iterations.
        Dim outdoorSheets = New Sheets.OutdoorSheets(shtOutdoor, Me.Settings)

        For i = 0 To Me.shtOutdoor.MaxRows - 1
            outdoorSheets.ChangeInterfaceItem(i)
        Next

        ' For web-based system types the indoor pass runs only when the selected tree node carries
        ' a ZoneComposite. Other system types always go on to the indoor pass with the selected
        ' node's tag.
        If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite = False AndAlso (Me.Settings.SystemType = SystemTypes.WebBased OrElse Me.Settings.SystemType = SystemTypes.Web) Then
            Exit Sub
        End If

        Dim composite = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
        ' The indoor helper is built with the selected composite, so each row is updated against
        ' that zone.
        Dim indoorSheets = New Sheets.IndoorSheets(shtIndoor, Me.Settings, composite)

        For i = 0 To Me.shtIndoor.MaxRows - 1
            indoorSheets.ChangeInterfaceItem(i)
        Next

    End Sub

    ''' <summary>
    ''' Change channel items.
    ''' </summary>
    Private Sub ChangeChannelItem()

        ' The digital I/O and pulse channel names and the outdoor power meter channel items are
        ' refreshed for every system type before the type-specific step.
        Dim digitalIOSheets = New Sheets.DigitalIOSheets(shtInterfaceSettingDio, Me.Settings)
        digitalIOSheets.SetName()
        Dim pulseSheets = New Sheets.PulseSheets(shtInterfaceSettingPulse, Me.Settings)
        pulseSheets.SetName()
        Dim outdoorSheets = New Sheets.OutdoorSheets(shtOutdoor, Me.Settings)
        outdoorSheets.ChangePowerMeterChannelItem()

        ' System types not named here, such as BACnetCompliant and VRF_only, get only the common
        ' refresh above.
        Select Case Me.Settings.SystemType
            Case SystemTypes.TouchScreen, SystemTypes.TouchScreen_Old, SystemTypes.MultiLocal, SystemTypes.DualLocal
                Me.ChangeChannelItemTouchScreen()
                Exit Select
            Case SystemTypes.Compliant, SystemTypes.CompliantK1, SystemTypes.CompliantK2, SystemTypes.CompliantK3, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                Me.ChangeChannelItemCompliant()
                Exit Select
            Case SystemTypes.WebBased, SystemTypes.Web
                Me.ChangeChannelItemWebBased()
                Exit Select
            Case SystemTypes.BACnet
                Me.ChangeChannelItemBACnet()
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Change outdoor item.
    ''' </summary>
    Private Sub ChangeOutdoorItem()

        ' Does nothing unless the selected tree node carries a ZoneComposite. Otherwise every
        ' indoor row is passed to IndoorSheets.ChangeOutdoorItem with that zone as context.
        If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite Then

            Dim composite = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
            Dim indoorSheets = New Sheets.IndoorSheets(shtIndoor, Me.Settings, composite)

            For i = 0 To Me.shtIndoor.MaxRows - 1
                indoorSheets.ChangeOutdoorItem(i)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Change zone name item.
    ''' </summary>
    Private Sub ChangeZoneNameItem()

        Try
            ' BeginUpdate holds back redrawing while many cells change, and IsRunning marks the
            ' sheet as busy. The Finally block clears the flag and ends the update even if the
            ' helper throws, so the sheet is not left suspended.
            Me.shtIndoor.BeginUpdate()
            Me.shtIndoor.IsRunning = True

            ' Web-based system types skip the zone name refresh but still pass through the update
            ' bracket.
            If Me.Settings.SystemType <> SystemTypes.WebBased AndAlso Me.Settings.SystemType <> SystemTypes.Web Then
                ' No composite is passed, so this refresh does not depend on the selected zone.
                Dim indoorSheets = New Sheets.IndoorSheets(shtIndoor, Me.Settings, Nothing)
                indoorSheets.ChangeZoneNameItem()
            End If

        Finally
            Me.shtIndoor.IsRunning = False
            Me.shtIndoor.EndUpdate()
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same update bracket and system-type check as the parameterless overload. It hands
    ''' the zone and the changeNoList integer mapping to IndoorSheets so the helper can apply those
    ''' specific changes.
    ''' </summary>
    Private Sub ChangeZoneNameItem(zone As ZoneNameItems, changeNoList As Dictionary(Of Integer, Integer))

        Try
            Me.shtIndoor.BeginUpdate()
            Me.shtIndoor.IsRunning = True

            If Me.Settings.SystemType <> SystemTypes.WebBased AndAlso Me.Settings.SystemType <> SystemTypes.Web Then
                Dim indoorSheets = New Sheets.IndoorSheets(shtIndoor, Me.Settings, Nothing)
                indoorSheets.ChangeZoneNameItem(zone, changeNoList)
            End If

        Finally
            Me.shtIndoor.IsRunning = False
            Me.shtIndoor.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Change children unit's value.
    ''' </summary>
    ''' <param name="column"></param>
    ''' <param name="row"></param>
    ''' <param name="value"></param>
    Private Sub ChangeChildrenUnitValue(column As Integer, row As Integer, value As Object)

        ' The outdoor setting lives in the row's Tag. Rows without one are ignored, because
        ' TryCast gives Nothing.
        Dim outdoor = TryCast(Me.shtOutdoor.Rows(row).Tag, Midarel.Entity.OutdoorSetting)
        If outdoor Is Nothing Then
            Exit Sub
        End If

        ' Capacity is looked up by unit type and capacity number. When no capacity is found,
        ' nothing changes.
        Dim capacity = Me.Parameter.EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
        If capacity Is Nothing Then
            Exit Sub
        End If

        ' Only combined models have child values to update. The count passed is one less than the
        ' combined model count: a capacity with 3 combined models sends 2, and a single model
        ' changes nothing.
        If 1 < capacity.CombinedModel.Count Then
            Dim outdoorSheets = New Sheets.OutdoorSheets(shtOutdoor, Me.Settings)
            outdoorSheets.ChangeChildrenValue(column, row, capacity.CombinedModel.Count - 1, value)
        End If

    End Sub

    ''' <summary>
    ''' Change secret mode visible.
    ''' </summary>
    Private Sub ChangeSecretModeVisible()

        ' Only reveals secret-mode items. When IsSecretMode is False it returns at once, and
        ' nothing in this routine hides them again.
        If Me.IsSecretMode = False Then
            Exit Sub
        End If

        Try
            ' Redrawing and layout are suspended on the sheets and tab controls changed below. The
            ' Finally block resumes each of them even if a step throws.
            Me.shtSystem.BeginUpdate()
            Me.shtOutdoor.BeginUpdate()
            Me.shtIndoor.BeginUpdate()
            Me.shtZoneNameSetting.BeginUpdate()
            Me.tabSetting.SuspendLayout()
            Me.tabServer.SuspendLayout()
            Me.ControlCommunicationTabControl.SuspendLayout()

            'Show hide columns.
            Me.shtOutdoor.Columns(9).Hidden = False
            Me.shtIndoor.Columns(18).Hidden = False
            Me.shtInterfaceSettingPulse.Columns(3).Hidden = False
            Me.shtOutdoor.Columns(12).Hidden = False
            Me.shtIndoor.Columns(20).Hidden = False

            'Add or remove tab pages.
            If Me.tabSetting.TabPages.Contains(Me.OtherTabPage) = False Then
                ' The Other page is placed directly after the Indoor page, and only when the
                ' Indoor page is present. Otherwise it stays absent at this point, though the
                ' BACnet web-based branch below can still add it.
                If Me.tabSetting.TabPages.Contains(Me.IndoorTabPage) = True Then
                    Dim indoorIndex = Me.tabSetting.TabPages.IndexOf(Me.IndoorTabPage)
                    Me.tabSetting.TabPages.Insert(indoorIndex + 1, Me.OtherTabPage)
                End If
            End If

            ' The zone name sheet hides its row headers and shows its first column instead.
            Me.shtZoneNameSetting.RowHeaders.Visible = False
            Me.shtZoneNameSetting.Columns(0).Hidden = False

            'Modify columns.
            Me.shtOutdoor.Columns(9).Lock = False
            ' Column 9 of the outdoor sheet is unlocked and column 19 of the indoor sheet is
            ' enabled. Both, along with pulse column 3, get new upper limits below.
            Me.shtIndoor.Columns(19).Enabled = True
            'Change value limit of editor.
            Dim pulseNoEditor = DirectCast(shtInterfaceSettingPulse.Columns(3).Editor, NumberEditor)
            ' The editors are cast to NumberEditor, so these columns must hold numeric editors or
            ' DirectCast throws.
            Dim forcedValueEditor = DirectCast(Me.shtOutdoor.Columns(9).Editor, NumberEditor)
            Dim forcedIndoorEditor = DirectCast(Me.shtIndoor.Columns(19).Editor, NumberEditor)

            ' Upper limits depend on the system type. For example, a TouchScreen system allows 512
            ' in both forced columns, but when the new-version check passes the outdoor limit
            ' drops to 192 while the indoor limit stays 512. VRF_only leaves the pulse editor's
            ' limit unchanged.
            Select Case Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen_Old
                    pulseNoEditor.MaxValue = 64
                    forcedValueEditor.MaxValue = 512
                    forcedIndoorEditor.MaxValue = 512
                    If Utility.SettingUtility.CheckTouchScreenNewVersion(Me.Settings) = True Then
                        forcedValueEditor.MaxValue = 192
                    End If
                    Exit Select
                Case SystemTypes.Compliant, SystemTypes.CompliantK1, SystemTypes.CompliantK2, SystemTypes.CompliantK3
                    pulseNoEditor.MaxValue = 32
                    forcedValueEditor.MaxValue = 48
                    forcedIndoorEditor.MaxValue = 128
                    Exit Select
                Case SystemTypes.BACnet
                    pulseNoEditor.MaxValue = 32
                    forcedValueEditor.MaxValue = 67
                    forcedIndoorEditor.MaxValue = Utility.ConstUtility.GetMaxIndoor(Settings)
                    Exit Select
                Case SystemTypes.BACnetCompliant
                    pulseNoEditor.MaxValue = 32
                    forcedValueEditor.MaxValue = SystemDefault.MaximumAllOutdoorCount
                    forcedIndoorEditor.MaxValue = Utility.ConstUtility.GetMaxIndoor(Settings)
                    Exit Select
                Case SystemTypes.VRF_only
                    forcedValueEditor.MaxValue = SystemDefault.MaximumAllOutdoorCount
                    forcedIndoorEditor.MaxValue = Utility.ConstUtility.GetMaxIndoor(Settings)
                    Exit Select
                Case Else
                    pulseNoEditor.MaxValue = 32
                    forcedValueEditor.MaxValue = 512
                    forcedIndoorEditor.MaxValue = 256
                    Exit Select
            End Select

            ' The adjusted editors are assigned back to their columns.
            Me.shtInterfaceSettingPulse.Columns(3).Editor = pulseNoEditor
            Me.shtOutdoor.Columns(9).Editor = forcedValueEditor
            Me.shtIndoor.Columns(19).Editor = forcedIndoorEditor

            ' Only BACnet has further secret-mode work. The TouchScreen and Compliant cases, and
            ' every type not listed, stop after the column and editor changes above.
            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.TouchScreen_Old
                    Exit Select
                Case SystemTypes.Compliant, SystemTypes.CompliantK1, SystemTypes.CompliantK2, SystemTypes.CompliantK3
                    Exit Select
                Case SystemTypes.BACnet
                    ToolToolStripMenuItem.Enabled = True
                    ToolBACnetSettingToolStripMenuItem.Available = True

                    ' ChangeObjectHidden receives IsSecretMode, which is always True at this
                    ' point.
                    Dim controlObjectSheets = New Sheets.ControlObjectSheets(Me.ControlObjectSheet, Settings)
                    controlObjectSheets.ChangeObjectHidden(Me.IsSecretMode)

                    ' The tab, menu and column changes below apply only to these three web-based
                    ' server types.
                    If Me.Settings.ServerType = ServerTypes.WebBased OrElse _
                                    Me.Settings.ServerType = ServerTypes.WebBased_Option OrElse _
                                    Me.Settings.ServerType = ServerTypes.WebBasedForHappyParking Then
                        If Me.tabSetting.TabPages.Contains(Me.ControlIndoorTabPage) = False Then
                            ' The Control Indoor page goes right after the Control Communication
                            ' page. If that page is absent, IndexOf returns -1 and the new page
                            ' goes first.
                            Dim controlIndoorIndex = Me.tabSetting.TabPages.IndexOf(Me.ControlCommunicationTabPage)
                            Me.tabSetting.TabPages.Insert(controlIndoorIndex + 1, Me.ControlIndoorTabPage)
                        End If

                        If Me.ControlCommunicationTabControl.TabPages.Contains(Me.ControlObjectTabPage) = False Then
                            Me.ControlCommunicationTabControl.TabPages.Insert(0, Me.ControlObjectTabPage)
                        End If

                        ' When the link, priority and partner pages are all absent, they are
                        ' restored. If the communication page is showing, pages are inserted
                        ' around the existing ones: starting from Object and ForeignDevice,
                        ' inserting Partner at 1, Priority at 1 and Link at 0 gives Link, Object,
                        ' Priority, Partner, ForeignDevice. That matches the order the other
                        ' branch builds by clearing and adding all five.
                        If Me.ControlCommunicationTabControl.TabPages.Contains(Me.ControlLinkTabPage) = False AndAlso _
                           Me.ControlCommunicationTabControl.TabPages.Contains(Me.ControlPriorityTabPage) = False AndAlso _
                           Me.ControlCommunicationTabControl.TabPages.Contains(Me.ControlPartnerTabPage) = False Then
                            If Me.tabSetting.SelectedTab.Equals(Me.ControlCommunicationTabPage) Then
                                Me.ControlCommunicationTabControl.TabPages.Insert(1, Me.ControlPartnerTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Insert(1, Me.ControlPriorityTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Insert(0, Me.ControlLinkTabPage)
                            Else
                                Me.ControlCommunicationTabControl.TabPages.Clear()
                                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlLinkTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlObjectTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlPriorityTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlPartnerTabPage)
                                Me.ControlCommunicationTabControl.TabPages.Add(Me.ControlForeignDeviceTabPage)
                            End If
                        End If

                        If Me.tabSetting.TabPages.Contains(Me.OutdoorTabPage) = False Then
                            ' The Outdoor page goes after the Server page, and its Operation menu
                            ' entry is added once. The Operation menu is enabled when its
                            ' drop-down has items, which it always does after the add.
                            Me.tabSetting.TabPages.Insert(tabSetting.TabPages.IndexOf(Me.ServerTabPage) + 1, Me.OutdoorTabPage)

                            Me.OperationOutdoorToolStripMenuItem.Visible = True
                            If OperationToolStripMenuItem.DropDownItems.Contains(OperationOutdoorToolStripMenuItem) = False Then
                                Me.OperationToolStripMenuItem.DropDownItems.Add(Me.OperationOutdoorToolStripMenuItem)
                                Me.OperationToolStripMenuItem.Enabled = OperationToolStripMenuItem.DropDownItems.Count > 0
                            End If
                        End If

                        If Me.tabSetting.TabPages.Contains(Me.IndoorTabPage) = False Then
                            ' The Indoor page goes after Outdoor. The Other page is then removed
                            ' and reinserted after Indoor, so it keeps following the Indoor page.
                            Me.tabSetting.TabPages.Insert(tabSetting.TabPages.IndexOf(Me.OutdoorTabPage) + 1, Me.IndoorTabPage)

                            Me.OperationIndoorToolStripMenuItem.Visible = True
                            If OperationToolStripMenuItem.DropDownItems.Contains(OperationIndoorToolStripMenuItem) = False Then
                                Me.OperationToolStripMenuItem.DropDownItems.Add(Me.OperationIndoorToolStripMenuItem)
                                Me.OperationToolStripMenuItem.Enabled = OperationToolStripMenuItem.DropDownItems.Count > 0
                            End If

                            Me.tabSetting.TabPages.Remove(Me.OtherTabPage)
                            Me.tabSetting.TabPages.Insert(tabSetting.TabPages.IndexOf(Me.IndoorTabPage) + 1, Me.OtherTabPage)
                        End If

                        ' The interface address and interface setting sub-pages are appended only
                        ' when missing, so repeated calls do not duplicate them.
                        If Me.tabServer.TabPages.Contains(Me.InterfaceAddressTabPage) = False Then
                            Me.tabServer.TabPages.Add(Me.InterfaceAddressTabPage)
                        End If
                        If Me.tabServer.TabPages.Contains(Me.InterfaceSettingTabPage) = False Then
                            Me.tabServer.TabPages.Add(Me.InterfaceSettingTabPage)
                        End If

                        ' The system sheet settings and the interface address relay columns are
                        ' updated through their helpers with the secret-mode flag. Column 6 of the
                        ' server setting sheet is unhidden directly.
                        Dim systemSheets = New Sheets.SystemSheets(shtSystem, Me.Settings)
                        systemSheets.ChangeSettingHidden(Me.IsSecretMode)

                        With Me.shtServerSetting
                            .Columns(6).Hidden = False
                        End With

                        Dim interfaceAddressSheets = New Sheets.AddressSheets(Me.shtInterfaceAddress, Me.Settings)
                        interfaceAddressSheets.ChangeRelayHidden(Me.IsSecretMode)

                        ' Of the three web-based server types, only this one shows the all-file
                        ' output menu item.
                        If Me.Settings.ServerType = ServerTypes.WebBasedForHappyParking Then
                            Me.FileAllFileOutputToolStripMenuItem.Visible = True
                        End If

                    End If
                    Exit Select
            End Select

        Finally
            Me.shtSystem.EndUpdate()
            Me.shtOutdoor.EndUpdate()
            Me.shtIndoor.EndUpdate()
            Me.shtZoneNameSetting.EndUpdate()
            Me.tabSetting.ResumeLayout()
            Me.tabServer.ResumeLayout()
            Me.ControlCommunicationTabControl.ResumeLayout()

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Renumber the interface address data.
    ''' </summary>
    Private Sub NumberingInterfaceNo()

        ' _isRun is set during renumbering, then restored to its earlier value rather than
        ' cleared. A caller that already had it set therefore keeps it set.
        Dim bRunning = _isRun
        _isRun = True
        Dim interfaceAddressSheets = New Sheets.AddressSheets(Me.shtInterfaceAddress, Me.Settings)
        interfaceAddressSheets.NumberingAddressData()
        _isRun = bRunning

    End Sub
    Public Sub AppendZone()

        ' Zones can be added only on web-based system types, and only below a node that carries a
        ' ZoneComposite.
        If Me.Settings.SystemType = SystemTypes.WebBased OrElse Me.Settings.SystemType = SystemTypes.Web Then
            If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite = False Then
                Exit Sub
            End If
            ' The new node is named after the level entry indexed by the parent's depth. A child
            ' of a root node (Level 0) takes Levels(0).Name, and a child of a depth-1 node takes
            ' Levels(1).Name.
            Dim childNode = New TreeNode(Me.Settings.LevelSetting.Levels(Me.ZoneTreeView.SelectedNode.Level).Name)
            Dim composite = New Midarel.Entity.ZoneComposite(childNode.Text)
            childNode.Tag = composite
            ' The composite is added to the parent's composite and the node to the parent node at
            ' the same step, keeping the zone model and the tree in step.
            DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite).Add(composite)
            Me.ZoneTreeView.SelectedNode.Nodes.Add(childNode)
            Me.ZoneTreeView.SelectedNode.Expand()
            ' The new node is selected, its indoor sheet is shown, and the window is marked
            ' edited. Label editing then starts so the user can rename the zone at once.
            Me.ZoneTreeView.SelectedNode = childNode
            Me.ZoneTreeView.LabelEdit = True
            ShowIndoorSetting(composite)
            IsEdited = True
            If childNode.IsEditing = False Then
                childNode.BeginEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remove zone.
    ''' </summary>
    Private Sub RemoveZone()
        ' Removal is limited to web-based system types with a selected node. A root node has no
        ' parent and is never removed.
        If (Me.Settings.SystemType = SystemTypes.WebBased OrElse Me.Settings.SystemType = SystemTypes.Web) AndAlso Me.ZoneTreeView.SelectedNode IsNot Nothing Then
            If Me.ZoneTreeView.SelectedNode.Parent Is Nothing Then
                Exit Sub
            End If

            ' Message 204 is filled with the zone's text and must be confirmed with OK. Any other
            ' answer leaves everything unchanged.
            Dim message = String.Format(Me.MessageManager.GetMessage(204), Me.ZoneTreeView.SelectedNode.Text)
            Dim result = MessageBox.Show(message, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If result <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' Both the parent and the selected node must carry ZoneComposite tags before anything
            ' is changed.
            If TypeOf (Me.ZoneTreeView.SelectedNode.Parent.Tag) Is Midarel.Entity.ZoneComposite = False Then
                Exit Sub
            End If

            If TypeOf (Me.ZoneTreeView.SelectedNode.Tag) Is Midarel.Entity.ZoneComposite = False Then
                Exit Sub
            End If

            Dim parent = DirectCast(Me.ZoneTreeView.SelectedNode.Parent.Tag, Midarel.Entity.ZoneComposite)
            Dim composite = DirectCast(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
            ' The zone leaves the parent composite before renumbering. Indoor model IDs, serial
            ' numbers and outdoor model IDs are then counted against the parent without it.
            parent.Remove(composite)

            Dim indoorSheets = New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, parent)

            indoorSheets.NumberingModelID()
            If Me.Settings.SystemType = SystemTypes.WebBased OrElse Me.Settings.SystemType = SystemTypes.Web Then
                indoorSheets.NumberingSerialNo()
            End If

            Dim outdoorSheets = New Sheets.OutdoorSheets(Me.shtOutdoor, Me.Settings)
            outdoorSheets.NumberingModelID()

            ' The tree node is removed only after the model and numbering are updated, and then
            ' the parent's indoor settings are shown.
            Me.ZoneTreeView.SelectedNode.Remove()

            ShowIndoorSetting(parent)
            IsEdited = True

        End If
    End Sub

    ''' <summary>
    ''' Fills the indoor sheet for the given composite while the outdoor sheet's running flag is
    ''' set, then clears the flag. Outdoor model IDs are renumbered only when the composite holds at
    ''' least one indoor unit.
    ''' </summary>
    Private Sub ShowIndoorSetting(composite As Midarel.Entity.ZoneComposite)

        Dim outdoorSheets = New Sheets.OutdoorSheets(Me.shtOutdoor, Me.Settings)
        outdoorSheets.ChangeRunning(True)
        Dim indoorSheets = New Sheets.IndoorSheets(shtIndoor, Me.Settings, composite)
        indoorSheets.SetValue()
        outdoorSheets.ChangeRunning(False)

        If composite.GetIndoorList().Count > 0 Then
            outdoorSheets.NumberingModelID()
        End If

    End Sub


    ''' <summary>
    ''' Set focus to sheet.
    ''' </summary>
    ''' <param name="column"></param>
    ''' <param name="row"></param>
    ''' <param name="sheets"></param>
    Public Sub SetSheetFocus(column As Integer, row As Integer, sheets As UI.Forms.Control.SettingSheet)
        ' Wraps the column and row in a Position and delegates to the overload below.
        SetSheetFocus(New Position(column, row), sheets)
    End Sub

    ''' <summary>
    ''' Set sheet's focus.
    ''' </summary>
    ''' <param name="position"></param>
    ''' <param name="sheets"></param>
    Public Sub SetSheetFocus(position As Position, sheets As UI.Forms.Control.SettingSheet)

        Try

            ' Select Case True runs the first case whose sheet equals the argument. It switches to
            ' that sheet's top tab and, for nested sheets, to the inner tab. A sheet that matches
            ' no case leaves the tabs as they are but still gets its active position.
            Select Case True
                Case Me.shtSystem.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.SystemTabPage)
                Case Me.shtServerSetting.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.ServerTabPage)
                    Me.tabServer.SelectTab(Me.ServerSettingTabPage)
                Case Me.shtInterfaceAddress.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.ServerTabPage)
                    Me.tabServer.SelectTab(Me.InterfaceAddressTabPage)
                Case Me.shtInterfaceSettingDio.Equals(sheets), _
                     Me.shtInterfaceSettingPulse.Equals(sheets), _
                     Me.BuiltInIoChannelSheet.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.ServerTabPage)
                    Me.tabServer.SelectTab(Me.InterfaceSettingTabPage)
                Case Me.shtZoneNameSetting.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.ZoneTabPage)
                Case Me.shtOutdoor.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.OutdoorTabPage)
                Case Me.shtIndoor.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.IndoorTabPage)
                Case Me.shtCustom.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.OtherTabPage)
                Case Me.DemandIndoorSheet.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.DemandTabPage)
                    Me.DemandTabControl.SelectTab(Me.DemandIndoorTabPage)
                Case Me.DemandOutdoorSheet.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.DemandTabPage)
                    Me.DemandTabControl.SelectTab(Me.DemandOutdoorTabPage)
                Case Me.ControlLinkSheet.Equals(sheets), _
                     Me.ControlObjectSheet.Equals(sheets), _
                     Me.ControlPrioritySheet.Equals(sheets), _
                     Me.ControlPartnerSheet.Equals(sheets), _
                     Me.ControlForeignDeviceSheet.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.ControlCommunicationTabPage)
                    ' The inner page is taken from the sheet's Parent, so these sheets must sit
                    ' directly on a TabPage or the cast throws.
                    Me.ControlCommunicationTabControl.SelectTab(DirectCast(sheets.Parent, TabPage))
                Case Me.ControlDemandSheet.Equals(sheets), _
                     Me.ControlFireAlarmSheet.Equals(sheets), _
                     Me.ControlPowerOutageSheet.Equals(sheets), _
                     Me.ControlSecuritySheet.Equals(sheets), _
                     Me.ControlPrivatePowerGenerationSheet.Equals(sheets), _
                     Me.ControlGeneralSheet.Equals(sheets), _
                     Me.ControlModeSheet.Equals(sheets)
                    Me.tabSetting.SelectTab(Me.ControlIndoorTabPage)
                    Me.ControlIndoorTabControl.SelectTab(DirectCast(sheets.Parent, TabPage))
            End Select
            ' Argument errors from tab selection or the position are only traced.
            ' ArgumentOutOfRangeException derives from ArgumentException, so its handler must come
            ' first to be reached, and any other exception propagates.
            sheets.ActivePosition = position

        Catch ex As ArgumentOutOfRangeException
            Global.Midarel.Common.Trace.Write(ex)
        Catch ex As ArgumentException
            Global.Midarel.Common.Trace.Write(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Set zone's focus.
    ''' </summary>
    ''' <param name="indoor"></param>
    Public Sub SetZoneFocus(indoor As Midarel.Entity.IndoorSetting)
        ' The indoor unit's zone is looked up in the zone settings, then searched for in the tree.
        SetZoneFocus(Me.Settings.ZoneSetting.GetZone(indoor))
    End Sub

    ''' <summary>
    ''' Zoneにフォーカスを設定する。
    ''' </summary>
    ''' <param name="zone"></param>
    Public Sub SetZoneFocus(zone As Midarel.Entity.ZoneComposite)

        ' The search starts at the first root node only, so zones under any other root node are
        ' not found.
        SetZoneFocus(zone, Me.ZoneTreeView.Nodes(0))

    End Sub

    ''' <summary>
    ''' Zoneにフォーカスを設定する。
    ''' </summary>
    ''' <param name="zone"></param>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Sub SetZoneFocus(zone As Midarel.Entity.ZoneComposite, node As TreeNode)

        ' A Nothing zone does nothing. A zone held by no node leaves the selection unchanged.
        If zone Is Nothing Then
            Exit Sub
        End If

        ' Nodes match by reference on their Tag. The children of a matching node are not searched,
        ' but the caller's loop still visits its remaining siblings.
        If node.Tag Is zone Then
            Me.ZoneTreeView.SelectedNode = node
        Else
            For Each subNode As TreeNode In node.Nodes
                SetZoneFocus(zone, subNode)
            Next
        End If

    End Sub


    Private Sub SetGroupName()

        ' Zone names are written into Settings first, and ChangeZoneNameTagCaption runs only after
        ' that.
        Dim defineManager = New Manager.DefineManager
        defineManager.SetZoneName(Settings, True)
        ChangeZoneNameTagCaption()

    End Sub

End Class
