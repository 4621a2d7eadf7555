' Handles the events of the control sheets and buttons in the system configuration window. Each
' handler wraps the grid in a new helper built from that sheet and Me.Settings, hands the work to
' it, and sends errors to ShowException. The pattern is the same for each sheet. ValueChanging
' validates the value, and an ApplicationException cancels the pending edit. ValueChanged sets
' IsEdited and calls GetChangedValue. Both handlers do nothing while the sheet's Reentrant flag is
' False. Add, delete and selection handlers refresh the delete button through
' ChangeControlCommunicationEnabled. The setup and release buttons are shared by every indoor tab
' and are moved to the selected tab's top panel.
#Region " Option & Imports "

Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports PSC.Framework.Common
Imports PSC.Framework.UI.Forms.ElTabelle
Imports PSC.Framework.UI.Forms.Control
Imports SFC.Uploader
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Library
Imports Midarel.SFC.UI.Forms.Control

#End Region

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " Controls "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Has no Handles clause, so it runs only if it is attached with AddHandler. It always sorts by
    ''' column 0 and ignores the event arguments.
    ''' </summary>
    Private Sub ControlLinkSheet_NoHeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs)
        Try
            Dim sheets As New ControlLinkSheets(ControlLinkSheet, Me.Settings)

            sheets.Sort(0)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts by the clicked header column (e.Column). A new helper is built on each click, so the
    ''' handler keeps no sort state itself.
    ''' </summary>
    Private Sub ControlLinkSheet_HeaderClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs)
        Try
            Dim sheets As New ControlLinkSheets(ControlLinkSheet, Me.Settings)

            sheets.Sort(e.Column)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the partner and foreign device handlers, there is no ApplicationException branch. Any
    ''' exception from CheckChangingValue is shown through ShowException, and this handler never
    ''' sets e.Cancel.
    ''' </summary>
    Private Sub ControlObjectSheet_ValueChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs) Handles ControlObjectSheet.ValueChanging
        Try
            If ControlObjectSheet.Reentrant = False Then
                Return
            End If

            Dim sheets As New ControlObjectSheets(ControlObjectSheet, Me.Settings)

            sheets.CheckChangingValue(e)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' IsEdited is set before GetChangedValue runs, so the window counts as edited even if reading
    ''' the changed value throws.
    ''' </summary>
    Private Sub ControlObjectSheet_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles ControlObjectSheet.ValueChanged
        Try
            If ControlObjectSheet.Reentrant = False Then
                Return
            End If
            Me.IsEdited = True

            Dim sheets As New ControlObjectSheets(ControlObjectSheet, Me.Settings)

            sheets.GetChangedValue(e.Position)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only ValueChanged is handled for the priority sheet. Its values are not checked by a
    ''' ValueChanging handler in this class.
    ''' </summary>
    Private Sub ControlPrioritySheet_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles ControlPrioritySheet.ValueChanged
        Try
            If ControlPrioritySheet.Reentrant = False Then
                Return
            End If
            Me.IsEdited = True

            Dim sheets As New ControlPrioritySheets(ControlPrioritySheet, Me.Settings)

            sheets.GetChangedValue(e.Position)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlPartnerSheet_ValueChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs) Handles ControlPartnerSheet.ValueChanging
        Try
            If ControlPartnerSheet.Reentrant = False Then
                Return
            End If

            Dim sheets As New ControlPartnerSheets(ControlPartnerSheet, Me.Settings)

            ' Validation runs first. If CheckChangingValue throws, SetChangedIpAddress is skipped.
            sheets.CheckChangingValue(e)

            ' Called for every column of the partner sheet, not only the IP address column. It
            ' gets the IpAddress column name and the current IsEdited value.
            sheets.SetChangedIpAddress(e, ControlPartnerSettingColumns.IpAddress.ToString, Me.IsEdited)
        Catch ex As ApplicationException
            ' An ApplicationException is shown as an application message, not a general exception.
            Me.ShowApplicationException(ex)
            ' Setting e.Cancel rejects the pending value, so the cell keeps its previous content.
            e.Cancel = True
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlPartnerSheet_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles ControlPartnerSheet.ValueChanged
        Try
            If ControlPartnerSheet.Reentrant = False Then
                Return
            End If
            Me.IsEdited = True

            Dim sheets As New ControlPartnerSheets(ControlPartnerSheet, Me.Settings)

            sheets.GetChangedValue(e.Position)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlPartnerAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlPartnerAddButton.Click
        Try
            ' CheckAdd must come before Add. When it throws an ApplicationException, no row is
            ' added, the delete button is left as it was and IsEdited is not set.
            Dim sheets As New ControlPartnerSheets(ControlPartnerSheet, Me.Settings)

            sheets.CheckAdd()
            sheets.Add()
            ' The row count has changed, so the enabled state of the delete button is recalculated
            ' for the sheet.
            Me.ChangeControlCommunicationEnabled(Me.ControlPartnerDeleteButton, Me.ControlPartnerSheet)
            Me.IsEdited = True
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlPartnerDeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ControlPartnerDeleteButton.Click
        ' The cursor is saved before the Try, so the Finally block can restore it on every exit,
        ' including the early returns.
        Dim currentCursor As Cursor = Cursor.Current
        Try
            ' With no selected rows there is nothing to remove, so the handler returns before
            ' asking for confirmation.
            If Me.ControlPartnerSheet.GetSelectedRows.Length < 1 Then
                Return
            End If

            ' Asks for OK/Cancel confirmation through MessageManager. Any answer other than OK
            ' leaves the sheet unchanged.
            Dim result As DialogResult = Me.MessageManager.Show(286, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If result <> Windows.Forms.DialogResult.OK Then
                Return
            End If

            ' The wait cursor is set only after confirmation, so the early returns never change
            ' the cursor.
            Cursor.Current = Cursors.WaitCursor

            Dim sheets As New ControlPartnerSheets(ControlPartnerSheet, Me.Settings)

            sheets.Remove()
            ' After the rows are removed, the delete button state is refreshed, because there may
            ' be no rows left to select.
            Me.ChangeControlCommunicationEnabled(Me.ControlPartnerDeleteButton, Me.ControlPartnerSheet)
            Me.IsEdited = True
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Cursor.Current = currentCursor
        End Try
    End Sub

    ''' <summary>
    ''' Both a block selection and a cell click can change the selection, so both refresh the delete
    ''' button.
    ''' </summary>
    Private Sub ControlPartnerSheet_SelectChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ControlPartnerSheet.BlockSelected, ControlPartnerSheet.CellClick
        Try
            Me.ChangeControlCommunicationEnabled(Me.ControlPartnerDeleteButton, Me.ControlPartnerSheet)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlForeignDeviceSheet_ValueChanging(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs) Handles ControlForeignDeviceSheet.ValueChanging
        Try
            If ControlForeignDeviceSheet.Reentrant = False Then
                Return
            End If

            Dim sheets As New ControlForeignDeviceSheets(ControlForeignDeviceSheet, Me.Settings)

            ' CheckChangingValue checks every column before the column-specific handling below.
            sheets.CheckChangingValue(e)

            ' Casts the raw column index to the enum. The order of the sheet's columns must match
            ' the enum's numeric values for the Select Case to find the IP address column.
            Dim column As ControlForeignDeviceSettingColumns = CType(e.Position.Column, ControlForeignDeviceSettingColumns)
            Select Case column
                ' Only the IP address column goes through SetChangedIpAddress. Other
                ' columns are only checked by CheckChangingValue.
                Case ControlForeignDeviceSettingColumns.IpAddress
                    sheets.SetChangedIpAddress(e, column.ToString, Me.IsEdited)
            End Select
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
            ' As with the partner sheet, an ApplicationException cancels the pending value so the
            ' cell keeps its old content.
            e.Cancel = True
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlForeignDeviceSheet_ValueChanged(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles ControlForeignDeviceSheet.ValueChanged
        Try
            If ControlForeignDeviceSheet.Reentrant = False Then
                Return
            End If
            Me.IsEdited = True

            Dim sheets As New ControlForeignDeviceSheets(ControlForeignDeviceSheet, Me.Settings)

            sheets.GetChangedValue(e.Position)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlForeignDeviceAddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ControlForeignDeviceAddButton.Click
        Try
            Dim sheets As New ControlForeignDeviceSheets(ControlForeignDeviceSheet, Me.Settings)

            ' Same order as the partner add: check first, then add, then refresh the delete
            ' button, and mark the window edited only on success.
            sheets.CheckAdd()
            sheets.Add()
            Me.ChangeControlCommunicationEnabled(Me.ControlForeignDeviceDeleteButton, Me.ControlForeignDeviceSheet)
            Me.IsEdited = True
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlForeignDeviceDeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ControlForeignDeviceDeleteButton.Click
        Dim currentCursor As Cursor = Cursor.Current
        Try
            ' Same confirmation flow as the partner delete: return when nothing is selected, ask
            ' OK/Cancel, then show the wait cursor while rows are removed.
            If Me.ControlForeignDeviceSheet.GetSelectedRows.Length < 1 Then
                Return
            End If

            Dim result As DialogResult = Me.MessageManager.Show(286, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If result <> Windows.Forms.DialogResult.OK Then
                Return
            End If

            Cursor.Current = Cursors.WaitCursor

            Dim sheets As New ControlForeignDeviceSheets(ControlForeignDeviceSheet, Me.Settings)

            sheets.Remove()
            Me.ChangeControlCommunicationEnabled(Me.ControlForeignDeviceDeleteButton, Me.ControlForeignDeviceSheet)
            Me.IsEdited = True
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Cursor.Current = currentCursor
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the partner sheet, LeaveEdit is also handled, so leaving a cell editor refreshes the
    ''' delete button as well.
    ''' </summary>
    Private Sub ControlForeignDeviceSheet_SelectChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlForeignDeviceSheet.LeaveEdit, ControlForeignDeviceSheet.BlockSelected, ControlForeignDeviceSheet.CellClick
        Try
            Me.ChangeControlCommunicationEnabled(Me.ControlForeignDeviceDeleteButton, Me.ControlForeignDeviceSheet)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlForeignDeviceSheet_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ControlForeignDeviceSheet.KeyUp
        Try
            ' The delete button is refreshed only when CheckPossibilityReleseSelection accepts the
            ' key event. Other key releases leave it unchanged.
            If Me.ControlForeignDeviceSheet.CheckPossibilityReleseSelection(e) Then
                Me.ChangeControlCommunicationEnabled(Me.ControlForeignDeviceDeleteButton, Me.ControlForeignDeviceSheet)
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlTabControl_Selected(ByVal sender As Object, ByVal e As EventArgs) Handles ControlIndoorTabControl.Selected
        Try
            Dim currentTopPanel As Panel = Nothing
            ' Select Case True tests the cases in order and takes the first match. The General tab
            ' maps to the external device top panel, not a panel named after it. Any other tab
            ' returns and leaves the shared buttons where they are.
            Select Case True
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlDemandTabPage))
                    currentTopPanel = Me.ControlDemandTopPanel
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlFireAlarmTabPage))
                    currentTopPanel = Me.ControlFireAlarmTopPanel
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlPowerOutageTabPage))
                    currentTopPanel = Me.ControlPowerOutageTopPanel
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlSecurityTabPage))
                    currentTopPanel = Me.ControlSecurityTopPanel
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlPrivatePowerGenerationTabPage))
                    currentTopPanel = Me.ControlPrivatePowerGenerationTopPanel
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlGeneralTabPage))
                    currentTopPanel = Me.ControlExternalDeviceTopPanel
                Case Else
                    Return
            End Select

            ' The setup and release buttons are single controls shared by all indoor tabs.
            ' Changing their Parent moves them onto the selected tab's top panel.
            Me.ControlSetupActionButton.Parent = currentTopPanel
            Me.ControlReleaseActionButton.Parent = currentTopPanel

            ' Measures the gap between the two buttons before moving them, so the spacing is kept.
            ' For example, setup Right 200 and release Left 210 give w = 10.
            Dim w As Integer = Me.ControlReleaseActionButton.Left - Me.ControlSetupActionButton.Right

            ' Right-aligns the release button and puts the setup button left of it with the same
            ' gap. For example, panel Width 500 and release Width 80 give release Left 420. Setup
            ' Width 80 and w 10 then give setup Left 420 - 80 - 10 = 330.
            Me.ControlReleaseActionButton.Left = currentTopPanel.Width - Me.ControlReleaseActionButton.Width
            Me.ControlSetupActionButton.Left = Me.ControlReleaseActionButton.Left - Me.ControlSetupActionButton.Width - w
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlSetupActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlSetupActionButton.Click
        Try
            ' IsEdited is set before the tab is matched, so it is true even when an unknown tab
            ' makes the handler return.
            Me.IsEdited = True

            Dim currentSheet As SettingSheet = Nothing
            ' Every tab except the demand tab uses level 1. For example, on the fire alarm tab
            ' ChangeControlSetting gets 1.
            Dim firstLevel As Int32 = 1
            Select Case True
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlDemandTabPage))
                    currentSheet = Me.ControlDemandSheet
                    ' The demand tab takes its level from the combo box. Convert.ToInt32 turns a
                    ' Nothing SelectedValue into 0.
                    firstLevel = Convert.ToInt32(Me.ControlLevelComboBox.SelectedValue)
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlFireAlarmTabPage))
                    currentSheet = Me.ControlFireAlarmSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlPowerOutageTabPage))
                    currentSheet = Me.ControlPowerOutageSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlSecurityTabPage))
                    currentSheet = Me.ControlSecuritySheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlPrivatePowerGenerationTabPage))
                    currentSheet = Me.ControlPrivatePowerGenerationSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlGeneralTabPage))
                    currentSheet = Me.ControlGeneralSheet
                Case Else
                    Return
            End Select

            Dim sheets As New Sheets.ControlIndoorSheets(currentSheet, Me.Settings)

            ' The setup button passes the chosen level (1 or above on most tabs). The release
            ' button passes 0 to the same method.
            sheets.ChangeControlSetting(firstLevel)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlReleaseActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlReleaseActionButton.Click
        Try
            ' Uses the same tab-to-sheet mapping as the setup button, but needs no level lookup.
            Me.IsEdited = True

            Dim currentSheet As SettingSheet = Nothing
            Select Case True
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlDemandTabPage))
                    currentSheet = Me.ControlDemandSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlFireAlarmTabPage))
                    currentSheet = Me.ControlFireAlarmSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlPowerOutageTabPage))
                    currentSheet = Me.ControlPowerOutageSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlSecurityTabPage))
                    currentSheet = Me.ControlSecuritySheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlPrivatePowerGenerationTabPage))
                    currentSheet = Me.ControlPrivatePowerGenerationSheet
                Case (Me.ControlIndoorTabControl.SelectedTab.Equals(Me.ControlGeneralTabPage))
                    currentSheet = Me.ControlGeneralSheet
                Case Else
                    Return
            End Select

            Dim sheets As New Sheets.ControlIndoorSheets(currentSheet, Me.Settings)

            ' Release always passes 0 to ChangeControlSetting, whatever the selected tab.
            sheets.ChangeControlSetting(0)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlModeSheet_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) Handles ControlModeSheet.CellNotify
        Try
            ' Only the Click notification is handled. Every other CellNotify name is ignored.
            Select Case e.Name
                Case GrapeCity.Win.ElTabelleSheet.CellNotifyEvents.Click
                    Dim sheets As New ControlModeSheets(Me.ControlModeSheet, Me.Settings)

                    ' Runs on each cell click, without checking which cell was clicked.
                    sheets.FixedCheckBox()
            End Select
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ControlModeSheet_ValueChanged(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs) Handles ControlModeSheet.ValueChanged
        Try
            ' Same guard as the other ValueChanged handlers: no edit flag and no value read while
            ' Reentrant is False.
            If ControlModeSheet.Reentrant = False Then
                Return
            End If
            Me.IsEdited = True

            Dim sheets As New ControlModeSheets(Me.ControlModeSheet, Me.Settings)

            sheets.GetChangedValue(e.Position)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            ' Steps run in a fixed order: style, then the saved position if SavePosition is set,
            ' then Initialize. An exception skips the remaining steps.
            Me.LoadStyle()

            If Me.SavePosition = True Then
                Me.PositionManager.Load()
            End If

            Me.Initialize()
        Catch ex As Exception
            ' Load errors are written to Trace, not shown with ShowException, so the user sees no
            ' message.
            System.Diagnostics.Trace.TraceError(ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Try
            ' The base handler runs first. The Finally block shows the owner window even if the
            ' base handler throws.
            MyBase.OnFormClosed(e)
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Me.Owner.Show()
        End Try
    End Sub

#End Region

End Class
