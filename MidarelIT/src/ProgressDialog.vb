' Shows the progress of a long-running scripted process. The caller wires the public handlers:
' ProgressChanged drives the bar and message, StatusChanged drives the cancel button and the byte
' totals behind the remaining-time estimate, ProcessStateChanged ends the dialog on error or
' success, and ActionExecuting lets the user veto actions. A timer animates trailing dots on the
' message, and _restartable decides whether it restarts after each tick. Cancelling is
' cooperative: the button sets a flag that the next ActionExecuting returns as e.Cancel, and a
' reported Cancel state makes the following Error close silently.
Option Strict On
Imports PSC.Framework.Net.Scripts
Imports Midarel.Net.Scripts
Imports Midarel.IT.Measurement
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.IT.Manager

Public Class ProgressDialog

    ''' <summary>
    ''' When False, the tick handler's Finally leaves the timer stopped; it is cleared when the
    ''' process ends and briefly while a modal question is open.
    ''' </summary>
    Private _restartable As Boolean
    ''' <summary>
    ''' Set only by the cancel button and never cleared, so once True every later action outside the
    ''' upgrade-check question is cancelled.
    ''' </summary>
    Private _canceling As Boolean
    ''' <summary>
    ''' Set when the process reports its Cancel state, so the Error that follows closes the dialog
    ''' without an error box.
    ''' </summary>
    Private _canceled As Boolean
    ''' <summary>
    ''' Created on the first status event 20 and Nothing before it, which is why each use checks for
    ''' Nothing first.
    ''' </summary>
    Private _remainingWatch As RemainingWatch
    ''' <summary>
    ''' Text the timer last wrote; a mismatch on the next tick means ProgressChanged replaced the
    ''' message.
    ''' </summary>
    Private _lastAnimatedText As String

    Public Property Server As Midarel.Entity.ServerEntity

    ''' <summary>
    ''' Detaches the Updated handler and clears SynchronizingObject so the watch no longer refers to
    ''' the closed form; nothing happens if no watch was ever created.
    ''' </summary>
    Private Sub ProgressDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If (_remainingWatch Is Nothing) Then Exit Sub
            RemoveHandler _remainingWatch.Updated, AddressOf RemainingWatch_Updated
            _remainingWatch.SynchronizingObject = Nothing
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only records the request; nothing stops until ActionExecuting runs for the next action.
    ''' Status event 18 can enable the button again.
    ''' </summary>
    Private Sub CancelActionButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelActionButton.Click
        Try
            _canceling = True
            CancelActionButton.Enabled = False
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub ProgressTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgressTimer.Tick
        ' Static, so the count of appended dots survives between ticks.
        Static counter As Integer = 0
        Try
            ' Stopped while working; the Finally block restarts it only if _restartable is still
            ' True.
            ProgressTimer.Stop()
            If (String.IsNullOrEmpty(MessageLabel.Text)) Then Exit Sub
            Dim last As String = MessageLabel.Text
            If last <> _lastAnimatedText Then
                ' A new message carries no dots from earlier ticks yet.
                counter = 0
            End If
            ' Trace for "Copying": counter 0 takes an empty tail and writes "Copying."; next tick
            ' the tail "." is stripped and counter 2 writes "Copying.."; then "Copying..."; then
            ' counter wraps from 4 to 0, giving plain "Copying" and a four-tick cycle.
            Dim remain = last.Substring(last.Length - counter)
            If (remain.Contains(".")) Then
                last = last.Substring(0, last.Length - counter)
            End If
            counter += 1
            If (counter > 3) Then
                counter = 0
            End If
            MessageLabel.Text = last & New String("."c, counter)
            _lastAnimatedText = MessageLabel.Text
        Catch ex As Exception
            ShowException(ex)
        Finally
            If (_restartable) Then
                ProgressTimer.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns the watch's estimate into hours and minutes; a negative estimate means none is
    ''' available and blanks the label.
    ''' </summary>
    Private Sub RemainingWatch_Updated(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim dblMS As Long = _remainingWatch.EstimatedMilliseconds
            If (dblMS < 0) Then
                RemainingLabel.Text = String.Empty
                Exit Sub
            End If
            ' Minutes are rounded first, then split: 5,430,000 ms is 90.5 minutes, CLng rounds
            ' half to even to 90, giving 1 hour and 30 minutes.
            Dim dblHour As Long = CLng(CLng(dblMS / 60000) \ 60)
            Dim dblMin As Long = CLng(dblMS / 60000) Mod 60
            If (dblHour < 0) Then
                dblHour = 0
            End If
            If (dblMin < 0) Then
                dblMin = 0
            End If
            RemainingLabel.Text = String.Format(MessageManager.GetMessage(411), dblHour, dblMin)
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to the process's overall state; Wait only updates the transfer text, while Error and
    ''' Success stop everything and close the dialog.
    ''' </summary>
    Public Sub ProcessStateChanged(ByVal sender As System.Object, ByVal e As ProcessStateChangedEventArgs)
        Try
            Select Case e.State
                Case ProcessState.Wait
                    TransferLabel.Text = String.Format(MessageManager.GetMessage(410), e.Message)
                ' Only recorded here; the dialog closes when the Error state that follows arrives.
                Case ProcessState.Cancel
                    _canceled = True
                Case ProcessState.Error
                    ' After a user cancel the Error is expected, so the watch is stopped and the
                    ' dialog closes without a message box.
                    If (_canceled) Then
                        If (_remainingWatch IsNot Nothing) Then
                            _remainingWatch.Stop()
                        End If
                        Me.Close()
                        Exit Sub
                    End If
                    ' Message 406 is the default; a ScriptException whose action identifier
                    ' matches one of the listed identifiers picks 407, 408 or 703 instead.
                    Dim mid As Integer = 406
                    If (TypeOf e.Exception Is ScriptException AndAlso TryCast(e.Exception, ScriptException).Action IsNot Nothing AndAlso TryCast(e.Exception, ScriptException).Action.Identifier IsNot Nothing) Then
                        Select Case TryCast(e.Exception, ScriptException).Action.Identifier
                            Case "confirm_restore_version", "confirm_restore_version_exe"
                                mid = 407
                            Case "confirm_rom_version", "confirm_upgrade_version"
                                mid = 408
                            Case "check_upgrade_version"
                                mid = 703
                        End Select
                    End If
                    ' Animation and estimate are halted before the modal box so neither updates
                    ' the dialog behind it.
                    _restartable = False
                    ProgressTimer.Stop()
                    If (_remainingWatch IsNot Nothing) Then
                        _remainingWatch.Stop()
                    End If
                    MessageManager.Show(mid, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                Case ProcessState.Success
                    _restartable = False
                    ProgressTimer.Stop()
                    If (_remainingWatch IsNot Nothing) Then
                        _remainingWatch.Stop()
                    End If
                    ' The remaining time is forced to 0 hours 0 minutes on success.
                    RemainingLabel.Text = String.Format(MessageManager.GetMessage(411), 0, 0)
                    ' Message 405 comes first, then one line per upgraded component; the lines are
                    ' joined with CRLF for a single box.
                    Dim messages As New List(Of String)(New String() {MessageManager.GetMessage(405)})
                    If (Server.Operation = 3) Then
                        ' Each "Upgrades" entry maps a component key to a string array whose first
                        ' two items fill the message; missing keys are skipped.
                        Dim upgrades As Dictionary(Of String, String()) = CType(Server.GetParameter("Upgrades"), Dictionary(Of String, String()))
                        If (upgrades IsNot Nothing) Then
                            Dim mgr As New UpgradeManager
                            ' Adds a line from message 707 with the key and the trimmed first two
                            ' values, only when the key is present.
                            Dim addmessge = Sub(ByVal key As String)
                                                If (upgrades.ContainsKey(key)) Then
                                                    messages.Add(String.Format(MessageManager.GetMessage(707), key, upgrades(key)(0).Trim(), upgrades(key)(1).Trim()))
                                                End If
                                            End Sub
                            ' The system type, and for BACNET also the server type, decides which
                            ' component keys are reported and in what order.
                            Select Case Server.SystemType
                                Case SystemTypes.AMTC_ELECTRICAL_DEVICE
                                    addmessge.Invoke(mgr.GetAmtcServiceKey)
                                    addmessge.Invoke(mgr.GetAmtcUiKey)
                                    addmessge.Invoke(mgr.GetAmtcWebBaseKey)
                                    addmessge.Invoke(mgr.GetAmtcEnergyMonitorKey)
                                Case SystemTypes.BACNET
                                    If (Server.ServerType = ServerTypes.BACnet_OWS) Then
                                        addmessge.Invoke(mgr.GetBACnetAacKey)
                                        addmessge.Invoke(mgr.GetBACnetLibKey)
                                        addmessge.Invoke(mgr.GetBACnetConfigBuilder)
                                        addmessge.Invoke(mgr.GetBACnetMACS)
                                    ElseIf (Server.ServerType = ServerTypes.Cyber_Router) Then
                                        addmessge.Invoke(mgr.GetBACnetAacKey)
                                        addmessge.Invoke(mgr.GetBACnetLibKey)
                                        addmessge.Invoke(mgr.GetBACnetMACS)
                                        addmessge.Invoke(mgr.GetBACnetSystemManager)
                                    Else
                                        addmessge.Invoke(mgr.GetBACnetAacKey)
                                        addmessge.Invoke(mgr.GetBACnetLibKey)
                                        addmessge.Invoke(mgr.GetMmsGwKey)
                                    End If
                                Case SystemTypes.CHILLER, SystemTypes.CHILLER_OWS
                                    addmessge.Invoke(mgr.GetChillerSIRM)
                                    addmessge.Invoke(mgr.GetChillerMACS)
                                    addmessge.Invoke(mgr.GetChillerSystemManager)
                                Case Else
                                    ' Other system types use messages 705 and 706 for the ROM and
                                    ' web keys, without the key name and without trimming.
                                    If (upgrades.ContainsKey(mgr.GetRomKey)) Then
                                        messages.Add(String.Format(MessageManager.GetMessage(705), upgrades(mgr.GetRomKey)(0), upgrades(mgr.GetRomKey)(1)))
                                    End If
                                    If (upgrades.ContainsKey(mgr.GetWebKey)) Then
                                        messages.Add(String.Format(MessageManager.GetMessage(706), upgrades(mgr.GetWebKey)(0), upgrades(mgr.GetWebKey)(1)))
                                    End If
                            End Select
                        End If
                    End If
                    ' Shown modally with the dialog as owner, so Close runs only after the user
                    ' dismisses it.
                    MessageBox.Show(Me, String.Join(ControlChars.CrLf, messages.ToArray()), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
            End Select
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Public Sub ProgressChanged(ByVal sender As System.Object, ByVal e As ProgressChangedEventArgs)
        Try
            ' A percentage outside the bar's Minimum–Maximum range throws; the exception goes to
            ' ShowException and the message is not updated.
            ProcessProgressBar.Value = e.Percentage
            If (Not (String.IsNullOrEmpty(e.Message))) Then
                ' Restarting the timer resets its interval, so the new text stays unanimated for a
                ' full tick.
                ProgressTimer.Stop()
                MessageLabel.Text = e.Message
                ' Centres the label: a 400-pixel form with a 120-pixel label puts it at x = 140.
                MessageLabel.Location = New Drawing.Point(Convert.ToInt32(Me.Width / 2 - MessageLabel.Width / 2), MessageLabel.Location.Y)
                ProgressTimer.Start()
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Event 18 enables cancelling and event 19 disables it. Event 20 adds the device's "size"
    ''' parameter to the total, and event 21 adds its "traffic" parameter to the amount done.
    ''' </summary>
    Public Sub StatusChanged(ByVal sender As System.Object, ByVal e As StatusChangedEventArgs)
        Try
            ' Throws if e.Device is not a ServerEntity; the exception is passed to ShowException.
            Dim deviceEntity As Midarel.Entity.ServerEntity = CType(e.Device, Midarel.Entity.ServerEntity)
            Select Case e.EventType
                Case 18
                    CancelActionButton.Enabled = True
                Case 19
                    CancelActionButton.Enabled = False
                Case 20
                    If (_remainingWatch Is Nothing) Then
                        ' Created once with 10000 and started; later 20 events only grow
                        ' WholeValue.
                        _remainingWatch = New RemainingWatch(10000)
                        _remainingWatch.SynchronizingObject = Me
                        AddHandler _remainingWatch.Updated, AddressOf RemainingWatch_Updated
                        _remainingWatch.Start()
                    End If
                    Dim value = Convert.ToDecimal(deviceEntity.GetParameter("size"))
                    _remainingWatch.WholeValue += value
                Case 21
                    ' A traffic event before any size event is ignored because there is no watch
                    ' yet.
                    If (_remainingWatch IsNot Nothing) Then
                        Dim value = Convert.ToDecimal(deviceEntity.GetParameter("traffic"))
                        _remainingWatch.Value += value
                    End If
            End Select
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Public Sub ActionExecuting(ByVal sender As System.Object, ByVal e As ActionCancelEventArgs)
        Try
            ' The upgrade-check action asks question 704, and No cancels it; the cancel flag is
            ' not consulted on this path.
            If (e IsNot Nothing AndAlso e.Action IsNot Nothing AndAlso String.Equals(e.Action.Identifier, "check_upgrade_version", StringComparison.OrdinalIgnoreCase)) Then
                ' The timer is stopped during the modal question and restarted afterwards.
                _restartable = False
                ProgressTimer.Stop()
                e.Cancel = Me.MessageManager.Show(704, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No
                _restartable = True
                ProgressTimer.Start()
            Else
                e.Cancel = _canceling
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Must run MyBase.Initialize first. Then it copies the owner's title, clears the labels and
    ''' starts the dot animation with restarting enabled.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        If (Owner IsNot Nothing) Then Text = Owner.Text
        MessageLabel.Text = String.Empty
        TransferLabel.Text = String.Empty
        RemainingLabel.Text = String.Empty
        _restartable = True
        ProgressTimer.Start()
    End Sub

End Class
