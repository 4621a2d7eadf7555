' Lets the user pick a target system and model, enter an IP address, ping it, and launch
' maintenance operations on it: setting initialize or delete, full backup, system initialize,
' restore, upgrade, download, controller backup delete and search object log download. The
' operation handlers call Check, mostly confirm through dialogs, and build a ServerEntity with an
' Operation and TruncateGroup flags. They then hand it to Execute(server), which adds the selected
' system, server and model defaults, prepares a work folder and message table, and runs a
' CommandManager or BACnetCommandManager on a background thread while a modal ProgressDialog
' receives its events. The shared fields _targetSystem and _targetServer are set by the two combo
' box handlers and drive which menus, check boxes and branches are enabled. Initialize must finish
' before the system combo reacts; _isInitialize enforces this. Ping runs on a BackgroundWorker,
' and the form stays disabled until it completes.
Imports Midarel.IT.Entity

Public Class MainWindow
    Inherits BaseWindow

    ''' <summary>
    ''' Stays True until Initialize has finished. While it is set,
    ''' TargetSystemComboBox_SelectedIndexChanged returns early, so the binding and default
    ''' selection done in Initialize do not call ChangeModelName; Initialize calls ChangeModelName
    ''' once itself at its end.
    ''' </summary>
    Private _isInitialize As Boolean = True
    ''' <summary>
    ''' Created and shown only by ChangeSecretModeVisible, after the About dialog has switched on
    ''' secret mode.
    ''' </summary>
    Private _debug As DebugWindow

    ''' <summary>
    ''' Starts at the value -1 until Initialize or TargetSystemComboBox_SelectedIndexChanged assigns
    ''' the selected system. It picks the model list in ChangeModelName and the branches in the
    ''' enable logic and in the operation handlers.
    ''' </summary>
    Private _targetSystem As SystemTypes = CType(-1, SystemTypes)
    ''' <summary>
    ''' Holds the server type of the selected model; only
    ''' TargetSystemModelComboBox_SelectedIndexChanged reassigns it, from
    ''' SystemModelDefault.ServerType.
    ''' </summary>
    Private _targetServer As ServerTypes = ServerTypes.Windows
    ''' <summary>
    ''' Read once in Initialize; it feeds the distinct systems of the system combo and, through
    ''' ChangeModelName, the models of each system.
    ''' </summary>
    Private _systemModelList As Entity.SystemModelNameEntity
    ''' <summary>
    ''' Built in Initialize from the current culture name; the language menu consults it, and
    ''' FormClosed calls it once the window is really closing.
    ''' </summary>
    Private _appConfigManager As Manager.AppConfigManager

#Region " V.1.0 Common functions(Form Event Hander) "

    ''' <summary>
    ''' This event occured after displayed this window.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
    Private Sub MainWindow_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Me.BringToForeground()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured before closing this window.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
    Private Sub MainWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim result As System.Windows.Forms.DialogResult
            ' Message 101 asks whether to close; any answer other than OK sets e.Cancel and keeps
            ' the window open. If the message itself throws, e.Cancel stays False and the window
            ' closes after the exception is shown.
            result = Me.MessageManager.Show(101, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question)
            If result <> Windows.Forms.DialogResult.OK Then
                e.Cancel = True
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured after closed this window.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
    Private Sub MainWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' FormClosed runs only when FormClosing was not cancelled, so the config change is
            ' requested only for a confirmed exit.
            Me._appConfigManager.ChangeAppConfig()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured after clicked the exit button on the Menu bar.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
    Private Sub FileExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileExitToolStripMenuItem.Click
        ' We don't have to check a exception, because this is calling a maethod...
        Me.ExitToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' This event occured after clicked the execute button on the Menu bar.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub OperationExecuteToolStripMenuItem_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles OperationExecuteToolStripMenuItem.Click
        ' We don't have to check a exception, because this is calling a maethod...
        Me.ExecuteToolStripButton.PerformClick()
    End Sub

    ''' <summary>
    ''' This event occured filll backup button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ToolFullBackupToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolFullBackupToolStripMenuItem.Click
        Try
            ' Check throws ApplicationException when a custom backup folder is ticked but left
            ' empty; it is caught below and shown with ShowApplicationException before any dialog
            ' appears.
            Me.Check()

            ' Returning from inside the Using still disposes the dialog; only OK goes on to build
            ' the entity.
            Using confirm As WarningDialog = New WarningDialog()
                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If
            End Using

            Dim value As Midarel.Entity.ServerEntity

            ' Both the constructor argument and Address take the typed IP text; every operation
            ' handler in this window builds its entity this way.
            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.FullBackup

            ' Execute(value) adds the selected system type, server type and model default before
            ' the run.
            Me.Execute(value)
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured initialize button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ToolInitializeSystemToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolInitializeSystemToolStripMenuItem.Click
        Try
            Me.Check()

            Dim isDelete As Boolean = False

            Using confirm As WarningDialog = New WarningDialog()

                ' The delete option is turned on only for the ITZ system with a Unicenter,
                ' Siserver, V2ActiveControl2 or V2Unicenter server; for example ITZ with Siserver
                ' turns it on, Compliant with Unicenter leaves it off.
                confirm.UseDeleteCheckBox = _
                 (Me._targetSystem = Midarel.SystemTypes.ITZ) _
                 And _
                 ((Me._targetServer = ServerTypes.Unicenter) _
                 Or _
                 (Me._targetServer = ServerTypes.Siserver) _
                 Or _
                 (Me._targetServer = ServerTypes.V2ActiveControl2) _
                 Or _
                 (Me._targetServer = ServerTypes.V2Unicenter))

                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                ' Read before the Using ends, while the dialog is not yet disposed.
                isDelete = confirm.IsDelete
            End Using

            ' Fetched before the Select Case because the V2Unicenter branch uses its
            ' DefaultIpAddress and the layout and trend checks below use its flags.
            Dim modelDefault As SystemModelDefault = Me.GetSystemDefaultOfSelectedModel()

            Dim value As Midarel.Entity.ServerEntity

            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.SystemInitialize

            ' Compliant, ActiveControl2 and Unicenter systems start from CompliantInitialize; for
            ' example a Unicenter system whose model has an ActiveControl2 server gets
            ' CompliantInitialize Or SiServer.
            Select Case Me._targetSystem
                Case SystemTypes.Compliant, SystemTypes.ActiveControl2, SystemTypes.Unicenter
                    value.TruncateGroup = Midarel.Entity.TruncateGroup.CompliantInitialize
                    If Me._targetServer = ServerTypes.ActiveControl2 Then
                        value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.SiServer
                    End If

                Case SystemTypes.ITZ
                    If isDelete Then
                        ' With the delete option, the IT hard disk group is added and a parameter
                        ' keyed by the server type's name (for example "Siserver") carries
                        ' IT.TruncateGroup.All; without it, the ITZ group and ITZOnly are used.
                        value.TruncateGroup = Midarel.Entity.TruncateGroup.CompliantInitialize + Midarel.Entity.TruncateGroup.ITHardDisk
                        value.SetParameter(Me._targetServer.ToString(), IT.TruncateGroup.All.ToString())
                    Else
                        value.TruncateGroup = Midarel.Entity.TruncateGroup.CompliantInitialize + Midarel.Entity.TruncateGroup.ITZ
                        value.SetParameter(Me._targetServer.ToString(), IT.TruncateGroup.ITZOnly.ToString())
                    End If

                    ' For a V2Unicenter server the entity Name is replaced by the model's default
                    ' IP, while Address keeps the typed text.
                    If Me._targetServer = ServerTypes.V2Unicenter Then
                        value.Name = modelDefault.DefaultIpAddress
                    End If

                Case Else
                    ' Any system not named above uses V2Initialize as its base group.
                    value.TruncateGroup = Midarel.Entity.TruncateGroup.V2Initialize
            End Select

            ' The model default flags are ORed on top of whichever base group the Select Case
            ' chose.
            If modelDefault.ShouldDeleteLayoutFile Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.Layout
            End If

            ' Trend deletion always sets both the CompliantTrend and RestoreDefaultTrend flags
            ' together, as in the other handlers of this window.
            If modelDefault.ShouldDeleteTrendFile Then
                value.TruncateGroup = value.TruncateGroup _
                 Or Midarel.Entity.TruncateGroup.CompliantTrend Or Midarel.Entity.TruncateGroup.RestoreDefaultTrend
            End If

            Me.Execute(value)
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured restore button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ToolRestoreToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolRestoreToolStripMenuItem.Click
        Try
            Me.Check()

            Dim withTrendFile As Boolean = False
            Dim restoreFolder As String = String.Empty

            ' Two dialogs run in sequence; cancelling either one returns before anything is built.
            Using confirm As RestoreConfirmDialog = New RestoreConfirmDialog()

                confirm.IsSecretMode = Me.IsSecretMode
                ' The system is read from the combo's SelectedValue, the Integer key bound in
                ' Initialize, rather than from _targetSystem.
                confirm.SystemType = CType(Me.TargetSystemComboBox.SelectedValue, Midarel.SystemTypes)

                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                ' The trend choice and folder are copied out before the dialog is disposed at End
                ' Using.
                withTrendFile = confirm.RestoreTrend
                restoreFolder = confirm.RestoreDirectory
            End Using

            Using confirm As WarningDialog = New WarningDialog()
                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If
            End Using

            Dim value As Midarel.Entity.ServerEntity

            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.Restore
            ' Restore is the base group; choosing to restore trends adds the same trend flag pair
            ' used elsewhere.
            value.TruncateGroup = Midarel.Entity.TruncateGroup.Restore
            If withTrendFile Then
                value.TruncateGroup = value.TruncateGroup _
                 Or Midarel.Entity.TruncateGroup.RestoreDefaultTrend Or Midarel.Entity.TruncateGroup.CompliantTrend
            End If
            ' The folder chosen in the dialog travels to the run on the entity.
            value.RestoreDirectory = restoreFolder

            Me.Execute(value)
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured upgrade button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ToolUpgradeToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolUpgradeToolStripMenuItem.Click
        Try
            Me.Check()

            Dim restoreFolder As String = String.Empty

            Using confirm As UpgradeConfirmDialog = New UpgradeConfirmDialog()

                confirm.IsSecretMode = Me.IsSecretMode

                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If

                restoreFolder = confirm.UpgradeDirectory
            End Using

            Using confirm As WarningDialog = New WarningDialog()
                ' Message 104 replaces the warning dialog's default message for this operation.
                confirm.MessageNo = 104
                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If
            End Using

            Dim value As Midarel.Entity.ServerEntity

            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.Upgrade
            ' The upgrade source folder goes into RestoreDirectory, the same property Restore
            ' uses.
            value.TruncateGroup = Midarel.Entity.TruncateGroup.UpgradeInitialize
            value.RestoreDirectory = restoreFolder

            Me.Execute(value)
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured download button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ToolDownloadToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolDownloadToolStripMenuItem.Click
        Try
            Me.Check()

            Dim value As Midarel.Entity.ServerEntity

            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.Download
            ' Download asks for no confirmation and carries no truncate groups.
            value.TruncateGroup = Midarel.Entity.TruncateGroup.None

            Me.Execute(value)
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes controller backups after one warning. Only Exception is caught here, so the
    ''' ApplicationException from Check is shown with ShowException rather than
    ''' ShowApplicationException.
    ''' </summary>
    Private Sub ToolDeleteControllerBackupToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolDeleteControllerBackupToolStripMenuItem.Click
        Try
            Me.Check()

            Using confirm As WarningDialog = New WarningDialog()
                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If
            End Using

            Dim value As Midarel.Entity.ServerEntity

            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.SettingDelete
            ' Uses the SettingDelete operation, with only the controller-backup trend group.
            value.TruncateGroup = Midarel.Entity.TruncateGroup.TrendControllerBackup

            Me.Execute(value)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the search object log with no confirmation; like the controller backup handler, it
    ''' shows Check's error with ShowException.
    ''' </summary>
    Private Sub ToolToolSearchObjectLogDownloadToolStripMenuItem_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
     ) Handles ToolSearchObjectLogDownloadToolStripMenuItem.Click
        Try
            Me.Check()

            Dim value As Midarel.Entity.ServerEntity

            value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
            value.Address = Me.IpAddressNetworkBox.Text
            value.Operation = OperationTypes.SearchObjectLogDownload
            value.TruncateGroup = Midarel.Entity.TruncateGroup.None

            Me.Execute(value)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured a language item is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub LanguageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Radio-style checking across the language items: only the clicked item ends up
            ' checked. This handler is attached with AddHandler in Initialize, not through
            ' Handles.
            For Each languageItem As ToolStripMenuItem In Me.ToolLanguageToolStripMenuItem.DropDownItems
                languageItem.Checked = languageItem.Equals(sender)
            Next

            ' The clicked item's Tag is passed to CheckCultureName; when it returns False,
            ' information message 105 is shown.
            If Not Me._appConfigManager.CheckCultureName(CType(sender, ToolStripMenuItem).Tag) Then
                Me.MessageManager.Show(105, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured after clicked the help about button on the Menu bar.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
    Private Sub HelpAboutToolStripMenuItem_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles HelpAboutToolStripMenuItem.Click
        Try
            Using splash As New SplashWindow()

                ' The password-protected unlock is offered only while secret mode is off; nothing
                ' in this window turns secret mode back off.
                If Not Me.IsSecretMode Then
                    splash.CanRollChange = True
                    splash.SetClickableRange()

                    splash.RollDialog = New PasswordDialog()
                End If

                If splash.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' An OK result from the splash switches on secret mode and then reveals the
                    ' debug window and language menu.
                    Me.IsSecretMode = True

                    Me.ChangeSecretModeVisible()
                End If
            End Using
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured the execute button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ExecuteToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles ExecuteToolStripButton.Click
        Try
            Me.Check()

            '2009/01/05 Triggerをかけないため警告をいれる
            If TrendCheckBox.Enabled AndAlso TrendCheckBox.Checked Then
                ' Message 206 is asked only when the trend box is both enabled and ticked;
                ' declining returns before the general warning dialog.
                If Me.MessageManager.Show(206, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) _
                    <> Windows.Forms.DialogResult.OK Then

                    Return
                End If
            End If

            Using confirm As WarningDialog = New WarningDialog()
                If confirm.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
                    Return
                End If
            End Using

            ' The parameterless Execute builds the entity from the radio buttons and check boxes
            ' and then calls Execute(server).
            Me.Execute()
        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured the exit button is clicked.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks></remarks>
    Private Sub ExitToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripButton.Click
        Try
            ' Close raises FormClosing, so the exit confirmation applies here and to the menu item
            ' that clicks this button.
            Me.Close()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This event occured a selected item was changed in list box.
    ''' </summary>
    ''' <param name="sender">The instance of the object that fired the event.</param>
    ''' <param name="e">The parameters associated with this event.</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub TargetSystemComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetSystemComboBox.SelectedIndexChanged
        Try
            ' Convert.ToString turns Nothing into an empty string, and TryParse then rejects it,
            ' so only an integer key goes on.
            Dim value As String = Convert.ToString(Me.TargetSystemComboBox.SelectedValue)

            Dim systemType As Integer = 0
            If Not Integer.TryParse(value, systemType) Then
                Return
            End If

            ' During Initialize the handler stops here; Initialize assigns _targetSystem itself
            ' and calls ChangeModelName once at the end.
            If Me._isInitialize Then
                Return
            End If

            Me._targetSystem = CType(Me.TargetSystemComboBox.SelectedValue, Midarel.SystemTypes)

            ' ChangeModelName rebinds the model combo, and the selection it sets runs
            ' TargetSystemModelComboBox_SelectedIndexChanged, which recomputes _targetServer and
            ' the enabled controls.
            Me.ChangeModelName()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub TargetSystemModelComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles TargetSystemModelComboBox.SelectedIndexChanged

        Try
            ' Returns while no CorrespondenceModel item is selected, because the rest reads the
            ' selected model's defaults.
            If Not TypeOf (TargetSystemModelComboBox.SelectedValue) Is Entity.CorrespondenceModel Then
                Return
            End If

            Dim modelDefault As SystemModelDefault = Me.GetSystemDefaultOfSelectedModel()

            ' The server type of the chosen model feeds every enable rule below and the later
            ' operation handlers.
            Me._targetServer = modelDefault.ServerType

            ' Full backup is enabled for Trigen only in secret mode, for Unicenter only with an
            ' ActiveControl2 server, and for V2ActiveControl2; for example Trigen outside secret
            ' mode disables it.
            Me.ToolFullBackupToolStripMenuItem _
                .Enabled = _
                       ((Me._targetSystem = SystemTypes.Trigen) AndAlso (Me.IsSecretMode)) _
                    OrElse ((Me._targetSystem = SystemTypes.Unicenter) AndAlso (Me._targetServer = ServerTypes.ActiveControl2)) _
                    OrElse (Me._targetSystem = SystemTypes.V2ActiveControl2)

            ' The initialize group follows the same Unicenter-with-ActiveControl2 rule plus
            ' Harris, V2Unicenter, Trigen and V2ActiveControl2.
            Me.InitializeGroupBox.Enabled = _
             ((Me._targetSystem = SystemTypes.Unicenter) AndAlso (Me._targetServer = ServerTypes.ActiveControl2)) _
             Or (Me._targetSystem = SystemTypes.Harris) _
             Or (Me._targetSystem = SystemTypes.V2Unicenter) _
             Or (Me._targetSystem = SystemTypes.Trigen) _
             Or (Me._targetSystem = SystemTypes.V2ActiveControl2)

            Me.TrendGroupBox.Enabled = modelDefault.TrendFileEnabled
            ' Each model change overwrites any typed address with the model's default address.
            Me.IpAddressNetworkBox.Text = modelDefault.DefaultIpAddress

            ' The address stays editable for ITZ only with a V2Unicenter server or in secret mode,
            ' for Siserver and DigitalControl only in secret mode, and for every other system.
            Select Case Me._targetSystem
                Case SystemTypes.ITZ
                    Me.IpAddressNetworkBox.Enabled = _
                     (Me._targetServer = ServerTypes.V2Unicenter) OrElse (Me.IsSecretMode)

                Case SystemTypes.Siserver, SystemTypes.DigitalControl
                    Me.IpAddressNetworkBox.Enabled = Me.IsSecretMode

                Case Else
                    Me.IpAddressNetworkBox.Enabled = True
            End Select

            Me.ToolUpgradeToolStripMenuItem.Enabled = _
               ((Me._targetSystem = SystemTypes.Unicenter) AndAlso (Me._targetServer = ServerTypes.ActiveControl2)) _
            OrElse (Me._targetSystem = SystemTypes.V2Unicenter) _
            OrElse (Me._targetSystem = SystemTypes.Trigen) _
            OrElse (Me._targetSystem = SystemTypes.ITZ) _
            OrElse (Me._targetSystem = SystemTypes.Siserver) _
            OrElse (Me._targetSystem = SystemTypes.DigitalControl) _
            OrElse (Me._targetSystem = SystemTypes.V2ActiveControl2)

            ' Restore and download are complementary: restore is off exactly for ITZ, Siserver and
            ' DigitalControl, where download is on.
            Me.ToolRestoreToolStripMenuItem.Enabled = _
             (Me._targetSystem <> SystemTypes.ITZ) _
             AndAlso (Me._targetSystem <> SystemTypes.Siserver) _
             AndAlso (Me._targetSystem <> SystemTypes.DigitalControl)

            Me.ToolDownloadToolStripMenuItem.Enabled = _
             (Me._targetSystem = SystemTypes.ITZ) _
             OrElse (Me._targetSystem = SystemTypes.Siserver) _
             OrElse (Me._targetSystem = SystemTypes.DigitalControl)

            Me.ToolDeleteControllerBackupToolStripMenuItem.Enabled = _
             modelDefault.DeleteControllerBackupFileEnabled

            Me.ReportCheckBox.Enabled = Not modelDefault.ReportFileDisabled

            ' The icon option exists only for a Unicenter system whose model has an ActiveControl2
            ' server.
            Me.IconCheckBox.Enabled = _
             ((Me._targetSystem = SystemTypes.Unicenter) AndAlso (Me._targetServer = ServerTypes.ActiveControl2))

            Me.LayoutCheckBox.Enabled = modelDefault.LayoutFileEnabled
            Me.PositionCheckBox.Enabled = modelDefault.PositionFileEnabled

            Me.ToolSearchObjectLogDownloadToolStripMenuItem.Enabled = _
                modelDefault.SearchObjectLogDownloadEnabled

            ' Enabled states changed without firing CheckedChanged, so the Execute enable state is
            ' recomputed here.
            DeleteCheckBox_CheckedChanged(sender, e)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub IpAddressNetworkBox_FieldChanged( _
            ByVal sender As System.Object, _
            ByVal e As PSC.Framework.UI.Forms.Control.NetworkBoxFieldChangedEventArgs _
     ) Handles IpAddressNetworkBox.FieldChanged
        ' Reusing the Validated handler makes the Ping button and Execute state follow every field
        ' edit, not just leaving the box.
        IpAddressNetworkBox_Validated(sender, e)
    End Sub

    Private Sub IpAddressNetworkBox_KeyDown( _
            ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs _
     ) Handles IpAddressNetworkBox.KeyDown
        Try
            ' Enter starts a ping only when PingButton is enabled, that is, when the text parses
            ' as an IP address.
            If (e.KeyCode = Keys.Enter) _
             AndAlso PingButton.Enabled Then

                PingButton.PerformClick()
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub IpAddressNetworkBox_Validated( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs _
     ) Handles IpAddressNetworkBox.Validated
        Try
            Dim address As System.Net.IPAddress = Nothing

            ' PingButton.Enabled also gates Execute in ChangeControlEnable, so an unparsable
            ' address disables both.
            Me.PingButton.Enabled = System.Net.IPAddress.TryParse(Me.IpAddressNetworkBox.Text, address)

            ' Recomputes the delete group and Execute state for the new Ping button state.
            ProcessingRadioButton_CheckedChanged(sender, e)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub PingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PingButton.Click
        Try
            ' The form is disabled for the whole ping; RunWorkerCompleted re-enables it in its
            ' Finally block.
            Me.Enabled = False
            Me.PingBackgroundWorker.RunWorkerAsync(Me.IpAddressNetworkBox.Text)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub ProcessingRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRadioButton.CheckedChanged, SettingRadioButton.CheckedChanged
        Try
            ' The deletion check boxes are usable only in delete mode.
            Me.DeleteGroupBox.Enabled = Me.DeleteRadioButton.Checked()

            Me.ChangeControlEnable()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every deletion check box shares this handler so any tick change recomputes the Execute
    ''' state.
    ''' </summary>
    Private Sub DeleteCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScheduleCheckBox.CheckedChanged, LayoutCheckBox.CheckedChanged, IconCheckBox.CheckedChanged, AlarmCheckBox.CheckedChanged, ReportCheckBox.CheckedChanged, PositionCheckBox.CheckedChanged, TrendCheckBox.CheckedChanged
        Try
            Me.ChangeControlEnable()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub BackupBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupBrowseButton.Click
        Try
            ' フォルダ名の表示.
            Using dlg As New System.Windows.Forms.FolderBrowserDialog()
                ' The browser opens at the folder currently typed, and the text changes only on
                ' OK.
                dlg.SelectedPath = BackupFolderTextBox.Text
                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    BackupFolderTextBox.Text = dlg.SelectedPath
                End If
            End Using
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub BackupFolderCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupFolderCheckBox.CheckedChanged
        Try
            ' donot change a click following in CheckBox.
            Dim isChecked As Boolean = Me.BackupFolderCheckBox.Checked

            ' The folder box and browse button follow the tick; Initialize starts them all off.
            Me.BackupFolderTextBox.Enabled = isChecked
            Me.BackupBrowseButton.Enabled = isChecked
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub PingBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles PingBackgroundWorker.DoWork

        ' Runs on the worker thread and reads only the address passed to RunWorkerAsync, not the
        ' address box.
        Dim targetAddress As String = e.Argument.ToString()

        Dim result As New System.Text.StringBuilder()
        result.AppendLine(String.Format(Me.MessageManager.GetMessage(201), targetAddress))

        Dim socketPing As New PSC.Framework.Net.Sockets.Ping()

        ' Sends four echo requests, one new Ping per attempt, and counts the successes.
        Dim max As Integer = 4
        Dim success As Integer = 0
        For count As Integer = 1 To max
            Using p As System.Net.NetworkInformation.Ping = New System.Net.NetworkInformation.Ping()
                Dim reply As System.Net.NetworkInformation.PingReply = p.Send(targetAddress)
                If reply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                    ' Message 202 is formatted with the reply address, round-trip time and TTL;
                    ' the half-second pause follows only a successful reply.
                    result.AppendLine(String.Format(Me.MessageManager.GetMessage(202),
                     reply.Address, reply.RoundtripTime, reply.Options.Ttl))
                    success += 1
                    Threading.Thread.Sleep(500)
                Else
                    Dim statusName As String
                    ' Status values outside the IPStatus enumeration are reported as Unknown.
                    If System.Enum.IsDefined(GetType(System.Net.NetworkInformation.IPStatus), reply.Status) Then
                        statusName = reply.Status.ToString()
                    Else
                        statusName = System.Net.NetworkInformation.IPStatus.Unknown.ToString()
                    End If
                    If Not String.IsNullOrEmpty(statusName) Then
                        ' Puts a space before each capital after the first and steps past the
                        ' inserted space; for example "TimedOut" becomes "Timed Out" and then
                        ' "Timed Out.".
                        For index As Integer = 1 To statusName.Length - 1
                            If Char.IsUpper(statusName.Chars(index)) Then
                                statusName = statusName.Insert(index, " ")
                                index += 1
                            End If
                        Next
                        statusName += "."
                        result.AppendLine(statusName)
                    End If
                End If
            End Using
        Next

        result.AppendLine(String.Format(Me.MessageManager.GetMessage(203), targetAddress))
        ' Message 204 gets sent, received, lost and the lost fraction; for example 3 successes of
        ' 4 give 4, 3, 1 and 0.25.
        result.AppendLine(String.Format(Me.MessageManager.GetMessage(204),
         max, success, max - success, CDbl(max - success) / CDbl(max)))
        ' The StringBuilder is the result; RunWorkerCompleted shows its text.
        e.Result = result

    End Sub

    Private Sub PingBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles PingBackgroundWorker.ProgressChanged
        Try
        Catch ex As Exception
            Trace.TraceError(ex.ToString())
        End Try
    End Sub

    Private Sub PingBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles PingBackgroundWorker.RunWorkerCompleted
        Try
            ' An exception thrown in DoWork arrives here as e.Error; returning still runs the
            ' Finally that re-enables the form.
            If Not e.Error Is Nothing Then
                Me.ShowException(e.Error)
                Return
            End If

            If Not e.Cancelled Then
                MessageBox.Show(Me, e.Result.ToString(), "ping")
            End If
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Me.Enabled = True
        End Try
    End Sub

#End Region

#Region " Method(Overrides) "

    Protected Overrides Sub Initialize()
        ' The base initialization runs first, before the model files and combo boxes are set up.
        MyBase.Initialize()

        Dim systemModelManager As New Manager.CorrespondenceModelManager()
        Me._systemModelList = systemModelManager.Read()
        ' The systems of the model file, in file order; the value is the Integer of the SystemTypes.
        Me.TargetSystemComboBox.DisplayMember = "Value"
        Me.TargetSystemComboBox.ValueMember = "Key"
        Me.TargetSystemComboBox.DataSource = Me._systemModelList.CorrespondenceModels.Select(Function(model) model.SystemType).Distinct() _
            .Select(Function(system) New KeyValuePair(Of Integer, String)(CInt(system), system.ToString())).ToList()

        ' Defaults to setting mode with every check box in the delete panel ticked; these
        ' assignments fire the CheckedChanged handlers, which only recompute the Execute state.
        Me.SettingRadioButton.Checked = True
        For Each item As Control In DeleteFlowLayoutPanel.Controls
            Dim box As CheckBox = TryCast(item, CheckBox)
            If Not box Is Nothing Then
                box.Checked = True
            End If
        Next
        Me.TrendCheckBox.Checked = True

        ' The custom backup folder starts off, with its box and button disabled to match.
        Me.BackupFolderCheckBox.Checked = False
        Me.BackupFolderTextBox.Enabled = False
        Me.BackupBrowseButton.Enabled = False

        Dim bmsManager As New Midarel.Manager.BmsManager()

        Dim bmsCollection As Midarel.Entity.BmsCollection = bmsManager.Read()

        ' An entry selects the default system only when its Options hold a "Default" key whose
        ' value parses as a Boolean.
        For Each bms As Midarel.Entity.BmsEntity In bmsCollection.Items
            If bms.Options Is Nothing Then
                Continue For
            End If

            Dim keyValue As Midarel.Entity.KeyValueEntity = bms.Options.GetKeyValueEntity("Default")
            If keyValue Is Nothing Then
                Continue For
            End If

            If keyValue.Value Is Nothing Then
                Continue For
            End If

            Dim isDefault As Boolean = False
            ' Only whether the value parses is tested, so "True" and "False" both pass; when
            ' several entries pass, the last one wins, because each overwrites the selection.
            If Not Boolean.TryParse(keyValue.Value, isDefault) Then
                Continue For
            End If

            ' SelectedValue is set as an Int32 to match the Integer keys, and _targetSystem is set
            ' directly because the combo handler returns during initialization.
            Me.TargetSystemComboBox.SelectedValue = Convert.ToInt32(bms.SystemType)
            Me._targetSystem = bms.SystemType
            Me.IpAddressNetworkBox.Text = bms.DefaultIpAddress
        Next

        ' Built after the culture entity is available, since the language menu below compares
        ' against the same name.
        Me._appConfigManager = New Manager.AppConfigManager(Me.CultureEntity.Name)

        For Each menuItem As ToolStripMenuItem In ToolLanguageToolStripMenuItem.DropDownItems
            ' The item whose Tag equals the current culture name starts checked; every item gets
            ' the shared click handler.
            If menuItem.Tag.Equals(Me.CultureEntity.Name) Then
                menuItem.Checked = True
            End If

            AddHandler menuItem.Click, AddressOf Me.LanguageToolStripMenuItem_Click
        Next

        ' Initialize Model Name
        Me.ChangeModelName()

        ' From here on, system combo changes reach ChangeModelName through the handler.
        Me._isInitialize = False
    End Sub

#End Region

#Region " Method(Private) "

    Private Sub ChangeControlEnable()

        ' Execute needs a valid address plus either setting mode or a ticked deletion option;
        ' Schedule and Alarm count when ticked, while the other options count only when also
        ' enabled. For example, delete mode with only a disabled Report box ticked gives False.
        Dim executeEnable As Boolean = Me.PingButton.Enabled() AndAlso _
          ((Me.SettingRadioButton.Checked) OrElse (Me.ScheduleCheckBox.Checked) OrElse _
           (Me.AlarmCheckBox.Checked) OrElse _
           (Me.ReportCheckBox.Checked AndAlso Me.ReportCheckBox.Enabled) OrElse _
           (Me.IconCheckBox.Checked AndAlso Me.IconCheckBox.Enabled) OrElse _
           (Me.LayoutCheckBox.Checked AndAlso Me.LayoutCheckBox.Enabled) OrElse _
           (Me.PositionCheckBox.Checked AndAlso Me.PositionCheckBox.Enabled) OrElse _
           (Me.TrendCheckBox.Checked AndAlso Me.TrendCheckBox.Enabled))

        Select Case Me._targetSystem
            Case SystemTypes.Compliant, SystemTypes.ActiveControl2, SystemTypes.Unicenter
                ' Compliant and ActiveControl2 systems always end disabled here; Unicenter stays
                ' enabled only with an ActiveControl2 server.
                If (Me._targetSystem <> SystemTypes.Unicenter) OrElse (Me._targetServer <> ServerTypes.ActiveControl2) Then
                    executeEnable = False
                End If

            Case SystemTypes.ITZ _
              , SystemTypes.Siserver _
              , SystemTypes.DigitalControl
                ' ITZ, Siserver and DigitalControl never run Execute; their work goes through the
                ' Tool menu operations.
                executeEnable = False

        End Select

        ' The menu item and toolbar button always share one enable state.
        Me.OperationExecuteToolStripMenuItem.Enabled = executeEnable
        Me.ExecuteToolStripButton.Enabled = executeEnable
    End Sub

    Private Sub Check()
        ' Only an empty or Nothing text fails; whitespace passes. The handlers call this first, so
        ' the failure appears before any confirmation dialog.
        If Me.BackupFolderCheckBox.Checked AndAlso _
           String.IsNullOrEmpty(Me.BackupFolderTextBox.Text) Then
            Throw New ApplicationException(Me.MessageManager.GetMessage(102))
        End If
    End Sub

    Private Sub Execute()
        Dim value As Midarel.Entity.ServerEntity

        value = New Midarel.Entity.ServerEntity(Me.IpAddressNetworkBox.Text)
        value.Address = Me.IpAddressNetworkBox.Text

        ' Setting mode uses the Initialize group plus the model's layout and trend flags, as in
        ' system initialize.
        If Me.SettingRadioButton.Checked Then
            value.Operation = Midarel.OperationTypes.SettingInitialize
            value.TruncateGroup = Midarel.Entity.TruncateGroup.Initialize

            Dim modelDefault As SystemModelDefault = Me.GetSystemDefaultOfSelectedModel()

            If modelDefault.ShouldDeleteLayoutFile Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.Layout
            End If
            If modelDefault.ShouldDeleteTrendFile Then
                value.TruncateGroup = value.TruncateGroup _
                 Or Midarel.Entity.TruncateGroup.CompliantTrend Or Midarel.Entity.TruncateGroup.RestoreDefaultTrend
            End If

        ElseIf Me.DeleteRadioButton.Checked Then
            ' Delete mode ORs each ticked option onto whatever the new entity's TruncateGroup
            ' holds; Schedule and Alarm are taken without an Enabled check, and the Position box
            ' maps to AlignGrid.
            value.Operation = Midarel.OperationTypes.SettingDelete
            If Me.ScheduleCheckBox.Checked Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.Schedule
            End If
            If Me.AlarmCheckBox.Checked Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.Alarm
            End If
            If Me.ReportCheckBox.Enabled AndAlso Me.ReportCheckBox.Checked Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.ReportSpooler
            End If
            If Me.IconCheckBox.Enabled AndAlso Me.IconCheckBox.Checked Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.Icon
            End If
            If Me.LayoutCheckBox.Enabled AndAlso Me.LayoutCheckBox.Checked Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.Layout
            End If
            If Me.PositionCheckBox.Enabled AndAlso Me.PositionCheckBox.Checked Then
                value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.AlignGrid
            End If

        End If

        ' The trend box applies after both branches, so it adds the trend flag pair in setting
        ' mode too.
        If Me.TrendCheckBox.Enabled AndAlso Me.TrendCheckBox.Checked Then
            value.TruncateGroup = value.TruncateGroup Or Midarel.Entity.TruncateGroup.CompliantTrend Or Midarel.Entity.TruncateGroup.RestoreDefaultTrend
        End If

        Me.Execute(value)
    End Sub

    ''' <summary>
    ''' Runs the script of the server's operation against the selected model on a worker thread,
    ''' and shows the progress dialog until the run ends. The files go to the folder named with
    ''' "Specify Folder Name", or else to the backup folder under the all-users application data.
    ''' </summary>
    Private Sub Execute(ByVal server As Midarel.Entity.ServerEntity)
        ' Runs on the UI thread. SystemType and ServerType are overwritten from the current
        ' selection, and the model defaults travel as the "SystemDefault" parameter.
        Dim modelDefault As SystemModelDefault = Me.GetSystemDefaultOfSelectedModel()
        server.SystemType = Me._targetSystem
        server.ServerType = Me._targetServer
        server.SetParameter("SystemDefault", modelDefault)

        ' Defaults to a "backup" folder under the all-users application data path; a ticked custom
        ' folder replaces it. CreateDirectory also creates missing parents and does nothing when
        ' the folder exists.
        Dim workDirectory As String = String.Format("{0}\backup", PSC.Framework.Util.AppUtils.GetAllUsersAppDataPath())
        If Me.BackupFolderCheckBox.Checked Then
            workDirectory = Me.BackupFolderTextBox.Text
        End If
        System.IO.Directory.CreateDirectory(workDirectory)

        ' The scripts name their progress texts by message number or by the message's Value name
        ' ("Connect", ...); CommandManager reports the end of a run only when "Complete" is there.
        Dim messages As New Dictionary(Of String, String)
        ' Each MessageID is stored under its number and, when it has a Value attribute, also under
        ' that name with the same text; an ID whose Value is "Connect" is reachable by both keys.
        For Each id As MessageID In [Enum].GetValues(GetType(MessageID))
            messages(CInt(id).ToString()) = Me.MessageManager.GetMessage(CInt(id))
            Dim name As Object = PSC.Framework.Attribute.ValueAttribute.GetValueAttribute(id)
            If name IsNot Nothing Then messages(name.ToString()) = messages(CInt(id).ToString())
        Next

        ' The dialog receives both the invoker's and the manager's events, and as
        ' SynchronizingObject it receives them on its own thread.
        Using progress As New ProgressDialog()
            progress.Server = server

            Dim invoker As New Controller.ProxyInvoker()
            invoker.SynchronizingObject = progress
            invoker.WorkDirectory = workDirectory
            AddHandler invoker.StatusChanged, AddressOf progress.StatusChanged
            AddHandler invoker.ProcessStateChanged, AddressOf progress.ProcessStateChanged
            AddHandler invoker.ActionExecuting, AddressOf progress.ActionExecuting

            Dim run As Action(Of Integer, Midarel.Entity.ServerEntity)
            ' BACnet systems use BACnetCommandManager and every other system uses CommandManager;
            ' both are wired the same way and loaded before the delegate is taken.
            If server.SystemType = SystemTypes.BACnet Then
                Dim manager As New Manager.BACnetCommandManager(invoker)
                AddHandler manager.StatusChanged, AddressOf progress.StatusChanged
                AddHandler manager.ProcessStateChanged, AddressOf progress.ProcessStateChanged
                AddHandler manager.ProgressChanged, AddressOf progress.ProgressChanged
                manager.SynchronizingObject = progress
                manager.WorkDirectory = workDirectory
                manager.Messages = messages
                manager.Load()
                run = AddressOf manager.Execute
            Else
                Dim manager As New Manager.CommandManager(invoker)
                AddHandler manager.StatusChanged, AddressOf progress.StatusChanged
                AddHandler manager.ProcessStateChanged, AddressOf progress.ProcessStateChanged
                AddHandler manager.ProgressChanged, AddressOf progress.ProgressChanged
                manager.SynchronizingObject = progress
                manager.WorkDirectory = workDirectory
                manager.Messages = messages
                manager.Load()
                run = AddressOf manager.Execute
            End If

            ' The managers report a failure through ProcessStateChanged before they rethrow it, so
            ' the worker only traces it.
            Dim worker As New System.Threading.Thread(
                Sub()
                    ' The operation is passed as its Integer value together with the entity.
                    Try
                        run(CInt(server.Operation), server)
                    Catch ex As Exception
                        Trace.TraceError(ex.ToString())
                    End Try
                End Sub)
            ' As a background thread it does not keep the process alive after the windows close.
            worker.IsBackground = True
            ' The events are marshalled onto the dialog, so the run starts once it is shown.
            AddHandler progress.Shown, Sub() worker.Start()
            ' ShowDialog blocks until the dialog closes; the thread is not joined, and the Using
            ' disposes the dialog on return.
            progress.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ChangeModelName()
        ' Takes the models of the current _targetSystem from the list read in Initialize.
        Dim model As CorrespondenceModelCollection = Me._systemModelList.GetCorrespondenceModelCollection(Me._targetSystem)

        Me.TargetSystemModelComboBox.DataSource = model.ToList()
        Me.TargetSystemModelComboBox.DisplayMember = "ModelName"
        ' With one model the combo is disabled and its first bound item stays selected; with more,
        ' the collection's default model is selected.
        Me.TargetSystemModelComboBox.Enabled = (model.Count > 1)

        If Me.TargetSystemModelComboBox.Enabled Then
            Me.SetModelName(model.GetDefaultModel())
        End If
    End Sub

    Private Sub SetModelName(ByVal setModel As CorrespondenceModel)
        ' A Nothing default leaves the current selection as bound.
        If setModel Is Nothing Then
            Return
        End If

        ' Relies on ChangeModelName having bound a List(Of CorrespondenceModel).
        Dim items As List(Of CorrespondenceModel) = CType(Me.TargetSystemModelComboBox.DataSource, List(Of CorrespondenceModel))

        For index As Integer = 0 To items.Count - 1
            Dim model As CorrespondenceModel = items(index)

            ' Matches by model number rather than by reference; if no item matches, the selection
            ' is left unchanged.
            If model.No = setModel.No Then
                Me.TargetSystemModelComboBox.SelectedIndex = index

                Exit For
            End If
        Next
    End Sub

    Private Sub ChangeSecretModeVisible()
        ' Does nothing unless secret mode is on; each call that passes opens a new debug window.
        If Not Me.IsSecretMode Then
            Return
        End If

        Me._debug = New DebugWindow()
        Me._debug.Show()

        ' The language menu and its separator appear only in secret mode.
        Me.ToolLanguageToolStripMenuItem.Visible = True
        Me.ToolMenuSeparator1.Visible = True
    End Sub

    Private Function GetSystemDefaultOfSelectedModel() As SystemModelDefault
        ' No ValueMember is set on the model combo, so SelectedValue is the CorrespondenceModel
        ' item itself.
        Dim model As CorrespondenceModel = CType(Me.TargetSystemModelComboBox.SelectedValue, CorrespondenceModel)

        Dim defaultManager As New Manager.SystemModelDefaultManager()

        ' A new manager is created for each call; the defaults are looked up by the model's system
        ' type and number.
        Return defaultManager.GetSystemModelDefault(model.SystemType, model.No, True)
    End Function

#End Region

End Class
