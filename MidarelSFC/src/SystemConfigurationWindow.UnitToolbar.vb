' Handles the toolbar buttons that edit the indoor, outdoor, tenant and zone-name grids of the
' system configuration window. Apart from the tenant button, each handler wraps the grid in a
' helper (IndoorSheets, OutdoorSheets or ZoneNameSheets) built over the grid and Settings. It runs
' that helper's checks, which raise ApplicationException when a limit is broken, then performs the
' edit, refreshes the menu enablement and sets IsEdited. The wait cursor is restored in Finally.
' ApplicationException goes to ShowApplicationException and anything else to ShowException, and
' row moves and copies hold _isRun true until Finally clears it.
Imports PSC.Framework.Util
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.Collections
Imports Midarel.Entity
Imports Midarel.Components.Entity
Imports Midarel.SFC.Utility

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " 定数 "

#End Region

#Region " フィールド "

#End Region

#Region " イベント制御 "

#Region " Indoor "

    ''' <summary>
    ''' Inserts an indoor row, with a row cap that depends on Settings.SystemType. When the cap is
    ''' reached, E_TENIN_INVALID_COUNT is raised and shown, and nothing is refreshed or marked
    ''' edited.
    ''' </summary>
    Private Sub tsbIndoorInsert_Click(sender As System.Object, e As System.EventArgs) Handles tsbIndoorInsert.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try

            Cursor.Current = Cursors.WaitCursor

            Select Case Settings.SystemType
                Case SystemTypes.Multi, SystemTypes.MultiS2
                    ' Multi and MultiS2 allow up to 512 rows: with 511 rows an insert succeeds,
                    ' and with 512 it throws.
                    If shtIndoor.MaxRows < 512 Then
                        Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, Settings.ZoneSetting)
                        sheet.Insert()
                    Else
                        Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.E_TENIN_INVALID_COUNT))
                    End If
                ' The four Family types share a cap of 128 rows.
                Case SystemTypes.FamilyMini, SystemTypes.FamilyMuls, SystemTypes.FamilyAir, SystemTypes.FamilySmulti
                    If shtIndoor.MaxRows < 128 Then
                        Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, Settings.ZoneSetting)
                        sheet.Insert()
                    Else
                        Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.E_TENIN_INVALID_COUNT))
                    End If

                Case SystemTypes.FamilyEco
                    ' FamilyEco has no count check and inserts into the zone selected in the tree
                    ' rather than into the whole ZoneSetting. With no selection the handler leaves
                    ' early, and Finally still restores the cursor.
                    If ZoneTreeView.SelectedNode Is Nothing Then Exit Sub

                    If TypeOf (ZoneTreeView.SelectedNode.Tag) Is ZoneComposite Then
                        Dim composite As ZoneComposite = DirectCast(ZoneTreeView.SelectedNode.Tag, ZoneComposite)

                        Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, composite)
                        sheet.Insert()
                    End If

                Case SystemTypes.BACnet

                    Dim indoorCount As Integer = 0

                    ' In Polygonal mode the count comes from SettingUtility over the zone's indoor
                    ' list rather than from the number of grid rows, so it can differ from
                    ' MaxRows.
                    If Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.Polygonal Then
                        indoorCount = SettingUtility.GetIndoorCount(Settings, Settings.ZoneSetting.GetIndoorList)
                    Else
                        indoorCount = shtIndoor.MaxRows
                    End If

                    ' Both limits must hold: the counted indoor total must be below
                    ' GetMaxIndoor(Settings), and the raw row count must be below
                    ' GetMaxIndoor(Settings, True).
                    If indoorCount < ConstUtility.GetMaxIndoor(Settings) AndAlso _
                       shtIndoor.MaxRows < ConstUtility.GetMaxIndoor(Settings, True) Then
                        Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, Settings.ZoneSetting)
                        sheet.Insert()
                    Else
                        Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.E_TENIN_INVALID_COUNT))
                    End If

                Case Else
                    ' Any other system type uses the GetMaxIndoor(Settings) limit against the row
                    ' count alone.
                    If shtIndoor.MaxRows < ConstUtility.GetMaxIndoor(Settings) Then
                        Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, Settings.ZoneSetting)
                        sheet.Insert()
                    Else
                        Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.E_TENIN_INVALID_COUNT))
                    End If
            End Select
            ' Runs after every branch of the Select that did not exit or throw, including a
            ' FamilyEco selection whose tag is not a ZoneComposite.
            ChangeIndoorMenuEnabled()

            UpdateTreeDisplay()

            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try

    End Sub

    ''' <summary>
    ''' Moves the active indoor row up within the zone selected in the tree, and only when that
    ''' node's Tag is a ZoneComposite.
    ''' </summary>
    Private Sub IndoorUpToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles IndoorUpToolStripButton.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try

            Cursor.Current = Cursors.WaitCursor

            If ZoneTreeView.SelectedNode Is Nothing Then Exit Sub

            If TypeOf (ZoneTreeView.SelectedNode.Tag) Is ZoneComposite Then
                Dim activeRow As GrapeCity.Win.ElTabelleSheet.Row = shtIndoor.Rows(shtIndoor.ActivePosition.Row)
                '室内変更
                Dim composite As ZoneComposite = DirectCast(ZoneTreeView.SelectedNode.Tag, ZoneComposite)

                ' The helper is scoped to the selected composite, so the move works on that zone's
                ' indoor list.
                Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, composite)
                '実行中に設定
                _isRun = True

                ' _isRun is true while the move runs, and Finally resets it to False even if Up
                ' throws.
                sheet.Up()

                IsEdited = True
            End If

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
            '実行中フラグを戻す
            _isRun = False
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of the up handler: moves the active indoor row down within the selected
    ''' ZoneComposite, with the same _isRun bracketing.
    ''' </summary>
    Private Sub IndoorDownToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles IndoorDownToolStripButton.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try

            Cursor.Current = Cursors.WaitCursor

            If ZoneTreeView.SelectedNode Is Nothing Then Exit Sub

            If TypeOf (ZoneTreeView.SelectedNode.Tag) Is ZoneComposite Then
                Dim activeRow As GrapeCity.Win.ElTabelleSheet.Row = shtIndoor.Rows(shtIndoor.ActivePosition.Row)
                '室内変更
                Dim composite As ZoneComposite = DirectCast(ZoneTreeView.SelectedNode.Tag, ZoneComposite)

                Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, composite)
                '実行中に設定
                _isRun = True

                ' _isRun is held true here too, and Finally clears it on both normal and
                ' exceptional exit.
                sheet.Down()

                IsEdited = True
            End If

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
            '実行中フラグを戻す
            _isRun = False
        End Try
    End Sub

    ''' <summary>
    ''' Clears the serial numbers of the indoor units in the selected zone after the user confirms
    ''' with OK.
    ''' </summary>
    Private Sub IndoorClearToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles IndoorClearToolStripButton.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try

            Cursor.Current = Cursors.WaitCursor

            If ZoneTreeView.SelectedNode Is Nothing Then Exit Sub

            ' The confirmation is asked before the Tag type is checked, so a non-composite node
            ' can still prompt and then do nothing.
            If MessageManager.Show(MessageCodes.Q_TENIN_RESET_LED_IP_NO, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.OK Then Exit Sub

            If Not (TypeOf (ZoneTreeView.SelectedNode.Tag) Is ZoneComposite) Then
                Exit Sub
            End If

            '室内クリア
            Dim composite As ZoneComposite = DirectCast(ZoneTreeView.SelectedNode.Tag, ZoneComposite)

            Dim sheet As New Sheets.IndoorSheets(shtIndoor, Settings, composite)
            ' Only ShowException handles errors here, so an ApplicationException from
            ' ClearSerialNo is shown through the generic path.
            sheet.ClearSerialNo()

            IsEdited = True

        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try

    End Sub

#End Region

#Region " Outdoor "

    ''' <summary>
    ''' 新規登録
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbOutdoorNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOutdoorNew.Click

        ' Adds a new outdoor row for the server chosen in cmbServer.
        Dim oldCursor As Cursor = Cursor.Current

        Try
            Dim sheet As New Sheets.OutdoorSheets(shtOutdoor, Settings)

            ' Checked before the wait cursor is set, so a limit error is reported with the normal
            ' cursor and nothing is added.
            sheet.CheckMaxOutdoor(cmbServer.SelectedIndex)

            Cursor.Current = Cursors.WaitCursor

            sheet.Add()
            ChangeOutdoorMenuEnabled()
            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try

    End Sub

    ''' <summary>
    ''' コピー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbOutdoorCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOutdoorCopy.Click

        Dim oldCursor As Cursor = Cursor.Current

        Try

            Dim sheet As New Sheets.OutdoorSheets(shtOutdoor, Settings)

            ' CheckCopy returns a warning text, or an empty string when no warning applies. An
            ' empty result copies without asking, and anything other than Yes cancels the copy.
            Dim message As String = sheet.CheckCopy(cmbServer.SelectedIndex)
            If Not String.IsNullOrEmpty(message) Then
                If MessageBox.Show(message, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                End If
            End If

            Cursor.Current = Cursors.WaitCursor

            '実行中に設定
            _isRun = True

            ' Copies the active row once. _isRun is cleared right after and again in Finally, so
            ' it is reset whether or not Copy throws.
            sheet.Copy(1)

            ChangeOutdoorMenuEnabled()

            '実行中フラグを戻す
            _isRun = False

            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor

            '実行中フラグを戻す
            _isRun = False
        End Try

    End Sub

    ''' <summary>
    ''' 複数コピー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbOutdoorMultiCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOutdoorMultiCopy.Click

        ' Copies the active outdoor row several times, limited by the unit count on its interface,
        ' a user-chosen count and the increment of column 5's text.
        Dim oldCursor As Cursor = Cursor.Current

        Try
            Dim sheet As Sheets.OutdoorSheets
            sheet = New Sheets.OutdoorSheets(shtOutdoor, Settings)
            ' All three checks run before any dialog opens, so a failure throws straight to the
            ' ApplicationException handler.
            sheet.CheckRangeInFamily()
            sheet.CheckMaxOutdoor(cmbServer.SelectedIndex)
            sheet.CheckIncrementStringLength(5)

            Dim systemType As String = String.Empty

            ' Chooses the system label used in the count messages: I_01 for Multi, MultiS2, BACnet
            ' and MultiS1000, and I_02 for the Family types and every other type.
            Select Case Settings.SystemType
                Case SystemTypes.Multi
                    systemType = MessageManager.GetMessage(MessageCodes.I_01)
                Case SystemTypes.MultiS2
                    systemType = MessageManager.GetMessage(MessageCodes.I_01)
                Case SystemTypes.FamilyMini, SystemTypes.FamilyMuls, SystemTypes.FamilyAir, SystemTypes.FamilySmulti
                    systemType = MessageManager.GetMessage(MessageCodes.I_02)
                Case SystemTypes.BACnet
                    systemType = MessageManager.GetMessage(MessageCodes.I_01)
                Case SystemTypes.MultiS1000
                    systemType = MessageManager.GetMessage(MessageCodes.I_01)
                Case Else
                    systemType = MessageManager.GetMessage(MessageCodes.I_02)
            End Select

            Using dialog = New UnitCopyDialog
                Dim setting = shtOutdoor.Rows(shtOutdoor.ActivePosition.Row).Tag
                ' DirectCast assumes the active row's Tag is an OutdoorSetting. Any other object
                ' throws InvalidCastException, which ShowException reports.
                Dim outdoorSetting As OutdoorSetting = DirectCast(setting, OutdoorSetting)

                ' Counts the outdoor units that share the active row's server and interface
                ' number.
                Dim nowUnitCount As Integer = Settings.OutdoorSettings.GetOutdoorListToInterface(outdoorSetting.Server, outdoorSetting.InterfaceNo).Count

                ' 24 is a hard ceiling per interface: at 24 or more existing units the copy is
                ' refused before the dialog opens.
                If nowUnitCount >= 24 Then
                    Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.E_SYSYTEMS_OUTDOOR_COUNT, systemType, 24))
                End If

                dialog.NowUnitCount = nowUnitCount
                ' Worked example: with 10 units now, MaxParentUnit 30 and 25 outdoor settings, the
                ' result is 24 - 10 - 5 = 9, and the dialog receives MaxUnitCount 15. A negative
                ' result is clamped to 0, which makes MaxUnitCount 24.
                Dim addUnitCount As Integer = 24 - nowUnitCount - (sheet.MaxParentUnit(cmbServer.SelectedIndex) - Settings.OutdoorSettings.Count)
                If addUnitCount < 0 Then
                    addUnitCount = 0
                End If
                dialog.MaxUnitCount = 24 - addUnitCount

                If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                ' A cancelled dialog or a count of zero leaves the grid and IsEdited untouched.
                If dialog.CopyUnitCount = 0 Then
                    Exit Sub
                End If

                Dim copyCount As Integer = dialog.CopyUnitCount

                ' Going past 16 units triggers a warning. Yes keeps the full count, while No trims
                ' it to 16 minus the current units (for example, 12 now with 8 requested gives 4).
                ' Nothing is copied when 16 or more already exist.
                If nowUnitCount + copyCount > 16 Then
                    If MessageBox.Show(MessageManager.GetMessage(MessageCodes.W_SYSTEMS_OUTDOOR_COUNT, systemType, 16, 17), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                        copyCount = 16 - nowUnitCount

                        If copyCount <= 0 Then
                            Exit Sub
                        End If
                    End If
                End If

                ' Column 5 of the active row is incremented once per copy, but only when it ends
                ' in a digit. Each step first checks the incremented text against the length rule.
                Dim stringU As String = shtOutdoor(5, shtOutdoor.ActivePosition.Row).Text
                Dim isIncremented As Boolean = True

                If Not String.IsNullOrEmpty(stringU) AndAlso _
                    NumberUtils.IsNumeric(stringU.Substring(stringU.Length - 1, 1)) Then

                    For j As Integer = 1 To copyCount
                        ' When an increment would break the length rule, the loop stops and the
                        ' copies done so far are kept. For example, 5 requested with failure at j
                        ' = 3 leaves copyCount at 2, and isIncremented becomes False.
                        If sheet.CheckIncrementStringLength(5, stringU) Then
                            stringU = PSC.Framework.Util.StringUtils.IncrementString(stringU)
                        Else
                            isIncremented = False
                            copyCount = j - 1

                            Exit For
                        End If
                    Next j
                End If

                ' copyCount can be 0 here when the very first increment failed, in which case no
                ' rows are copied and IsEdited stays as it was.
                If copyCount > 0 Then

                    Cursor.Current = Cursors.WaitCursor

                    '実行中に設定
                    _isRun = True

                    sheet.Copy(copyCount)

                    '実行中フラグを戻す
                    _isRun = False

                    IsEdited = True
                End If

                ChangeOutdoorMenuEnabled()

                ' Raised only after the allowed copies are made and the menus refreshed, so the
                ' user sees the maximum-extension notice about a partial copy that has already
                ' been applied.
                If Not isIncremented Then
                    Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.I_REGIST_MAX_EXTENTION))
                End If
            End Using
        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor

            '実行中フラグを戻す
            _isRun = False
        End Try

    End Sub

    ''' <summary>
    ''' 削除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbOutdoorDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOutdoorDelete.Click

        ' Deletes the selected outdoor rows after the Family range check and an OK confirmation.
        Dim oldCursor As Cursor = Cursor.Current

        Try

            ' With no selected rows the handler returns before the wait cursor or any check.
            If shtOutdoor.GetSelectedRows.Length < 1 Then
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            '室外削除
            Dim sheet As New Sheets.OutdoorSheets(shtOutdoor, Settings)

            'ファミリーの場合Start10は削除できない
            sheet.CheckRangeInFamily()

            ' The confirmation comes after the range check, so a forbidden Family deletion is
            ' refused without a prompt.
            If MessageManager.Show(MessageCodes.Q_CLEAR, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            sheet.Remove()

            ChangeOutdoorMenuEnabled()
            ' After removal, both the menu enablement and the outdoor item display are refreshed.
            ChangeOutdoorItem()

            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try

    End Sub

    ''' <summary>
    ''' 挿入
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbOutdoorInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOutdoorInsert.Click

        ' Inserts an outdoor row at the active position, and only when that row holds an
        ' OutdoorSetting.
        Dim oldCursor As Cursor = Cursor.Current

        Try

            Dim sheet As New Sheets.OutdoorSheets(shtOutdoor, Settings)

            ' On a row without an OutdoorSetting, only the Family range check runs. Its exception,
            ' if any, is shown, and then the handler returns without inserting.
            If Not TypeOf (shtOutdoor.Rows(shtOutdoor.ActivePosition.Row).Tag) Is OutdoorSetting Then
                'ファミリーの場合Start10は挿入できない
                sheet.CheckRangeInFamily()
                Exit Sub
            End If

            ' The server limit is checked after the row check and before the wait cursor.
            sheet.CheckMaxOutdoor(cmbServer.SelectedIndex)

            Cursor.Current = Cursors.WaitCursor

            sheet.Insert()

            ChangeOutdoorMenuEnabled()
            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try

    End Sub

#End Region

#Region " Tenant "

    ''' <summary>
    ''' Opens the monthly tenant dialog. The dialog receives Settings as its master and the result
    ''' of Settings.Clone as its edit target, along with the window's defaults and parameters.
    ''' </summary>
    Private Sub tsbMonthlyTenant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMonthlyTenant.Click

        Try
            Using dialog As New TenantSettingDialog

                dialog.SystemDefault = Me.SystemDefault
                dialog.Parameter = Me.Parameter
                dialog.MasterSettings = Settings
                dialog.EditSettings = Settings.Clone

                ' Cancelling returns without touching IsEdited, and only an OK result marks the
                ' window edited.
                If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If

            End Using

            If Not IsEdited Then
                IsEdited = True
            End If

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

#End Region

#Region " Zone "

    ''' <summary>
    ''' Adds a zone name of the kind chosen in cmbZoneName.
    ''' </summary>
    Private Sub tsbZoneNameNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneNameNew.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try
            ' The combo's SelectedIndex is converted directly to ZoneNameItems, so the combo's
            ' item order must line up with the enum values.
            Dim zoneNameType As ZoneNameItems = cmbZoneName.SelectedIndex
            Dim sheet As New Sheets.ZoneNameSheets(shtZoneNameSetting, Settings, zoneNameType)
            ' Passes the combo's display text to the limit check, which throws before the row is
            ' added.
            sheet.CheckMaxZoneName(cmbZoneName.Text)

            Cursor.Current = Cursors.WaitCursor

            sheet.Add()

            ChangeZoneMenuEnabled()
            ChangeZoneNameItem()
            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub

    ''' <summary>
    ''' Copies the active zone-name row once, and only when its Tag is a ZoneNameEntity.
    ''' </summary>
    Private Sub tsbZoneNameCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbZoneNameCopy.Click
        Dim oldCursor As Cursor = Cursor.Current

        Try
            If Not TypeOf (shtZoneNameSetting.Rows(shtZoneNameSetting.ActivePosition.Row).Tag) Is ZoneNameEntity Then
                Exit Sub
            End If

            Dim zoneNameType As ZoneNameItems = cmbZoneName.SelectedIndex

            Dim sheet As New Sheets.ZoneNameSheets(shtZoneNameSetting, Settings, zoneNameType)
            ' CheckCopy is called here only for its exception: its limit failure stops the copy
            ' before the wait cursor is set.
            sheet.CheckCopy(cmbZoneName.Text)

            Cursor.Current = Cursors.WaitCursor

            ' After the copy, the menu enablement and the zone-name item display are refreshed
            ' before the window is marked edited.
            sheet.Copy(1)

            ChangeZoneMenuEnabled()
            ChangeZoneNameItem()
            IsEdited = True

        Catch ex As ApplicationException
            ShowApplicationException(ex)
        Catch ex As Exception
            ShowException(ex)
        Finally
            Cursor.Current = oldCursor
        End Try

    End Sub

#End Region

#End Region

End Class
