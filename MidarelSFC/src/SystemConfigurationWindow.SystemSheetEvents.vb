' Turns edits in the shtSystem sheet into changes on Settings, and keeps the rest of the window in
' step with them. shtSystem_ValueChanged branches on the edited row and writes the new value to
' Settings.SystemSetting, Settings.BACnetSetting or Settings.ZoneSetting. For some rows it also
' rewrites or locks other shtSystem cells and refreshes the server, interface, channel and
' control-mode sheets. EnterEdit stores the cell text in _oldActiveCellValue, CellNotify uses that
' text to undo typing that goes over a byte limit, and ValueChanged clears it after each commit.
' The _isRun flag is shared with other parts of the window and stops the follow-up work (prompts,
' group names, graph defaults, detail resets) while it is True.
Imports PSC.Framework.Util
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Entity

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "Definition"

#End Region

#Region "Private Member"
#End Region

#Region "Implements Sheet events"
    ''' <summary>
    ''' Sheet system value changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtSystem_ValueChanged(ByVal sender As System.Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)

        ' Any committed change marks the window as edited, including rows that no branch below
        ' handles.
        Me.IsEdited = True

        ' The sheet has a single value column, so the edited row alone chooses which setting is
        ' written. The cases are not in numeric order; rows 13/14 and row 22 sit out of sequence.
        Select Case e.Position.Row
            Case 0 '"System name"
                Dim buildingName As String = CStr(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.BuildingName = buildingName

                ' The building name is also shown as the root node of the zone tree and used as
                ' the zone setting name, so all three are updated together.
                ZoneTreeView.Nodes(0).Text = buildingName
                Settings.ZoneSetting.Name = buildingName

            Case 1 '"Controller No."
                ' Only TCC and TCCM systems store the controller number; for any other system type
                ' the edited value is not copied into Settings.
                If Me.Settings.SystemType = SystemTypes.TCC OrElse Me.Settings.SystemType = SystemTypes.TCCM Then
                    Dim controllerNo As ControllerNoTypes = CType(CInt(shtSystem.GetValue(e.Position)), ControllerNoTypes)
                    Me.Settings.SystemSetting.ControllerNo = controllerNo

                    ChangeServerVisible()
                    ChangeServerItem()
                End If

            Case 2 'integration server
                If Me.Settings.SystemType = SystemTypes.ZMU Then
                    Dim value As Integer = CInt(shtSystem.GetValue(e.Position))
                    Settings.SystemSetting.IntegrationServer = CType(value, Permissions)
                    Dim systemSheets As New SystemSheets(shtSystem, Settings)

                    ' The sheet's indexer is (column, row), so shtSystem(0, 3) is the
                    ' gateway-count cell and SetValue(0, 6, …) writes the indoor-unit count in row
                    ' 6.
                    If Settings.SystemSetting.IntegrationServer <> Midarel.Permissions.Disable Then
                        shtSystem(0, 3).Enabled = True
                        ' The indoor-unit cap grows with the number of gateways. For example, with
                        ' 3 gateways the cap is 3 × IndoorMaxUnitToServer, and a larger
                        ' IndoorUnitCount is cut down to that cap before the new maximum is
                        ' applied.
                        Dim maxValue As Integer = Settings.SystemSetting.GatewayCount * IndoorMaxUnitToServer
                        If Settings.SystemSetting.IndoorUnitCount > maxValue Then
                            shtSystem.SetValue(0, 6, maxValue)
                        End If
                        systemSheets.SetMaxValue(0, 6, maxValue)
                        shtServerSetting.RowHeaders(0, 0).Caption = MessageManager.GetMessage(236)
                    Else
                        ' With the integration server disabled, the gateway count is reset to 0
                        ' and its cell is locked. The indoor-unit cap then falls back to a single
                        ' IndoorMaxUnitToServer.
                        shtSystem.SetValue(0, 3, 0)
                        shtSystem(0, 3).Enabled = False
                        If Settings.SystemSetting.IndoorUnitCount > IndoorMaxUnitToServer Then
                            shtSystem.SetValue(0, 6, IndoorMaxUnitToServer)
                        End If
                        systemSheets.SetMaxValue(0, 6, IndoorMaxUnitToServer)
                        shtServerSetting.RowHeaders(0, 0).Caption = MessageManager.GetMessage(237)
                    End If

                    ' The server sheet's names and row header are rebuilt after the permission
                    ' changes, and interface numbers are then renumbered.
                    Dim sheetServer As New ServerSheets(shtServerSetting, Settings)
                    sheetServer.SetName()

                    ChangeServerVisible()
                    ChangeServerItem()
                    NumberingInterfaceNo()
                End If
            Case 3 'gateway count
                Dim value As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.GatewayCount = value

                ' For ZMU systems, the gateway count and the integration-server row are kept
                ' consistent with each other.
                Select Case Me.Settings.SystemType
                    Case SystemTypes.ZMU
                        Dim systemSheets As New SystemSheets(shtSystem, Settings)
                        ' A positive count forces row 2 to Enable and caps indoor units at count ×
                        ' IndoorMaxUnitToServer. A count of 0 forces row 2 to Disable and caps
                        ' indoor units at IndoorMaxUnitToServer.
                        If value > 0 Then
                            Dim maxValue As Integer = Settings.SystemSetting.GatewayCount * IndoorMaxUnitToServer
                            If Settings.SystemSetting.IndoorUnitCount > maxValue Then
                                shtSystem.SetValue(0, 6, maxValue)
                            End If
                            systemSheets.SetMaxValue(0, 6, maxValue)
                            If Settings.SystemSetting.IntegrationServer <> Midarel.Permissions.Enable Then
                                shtSystem.SetValue(0, 2, Midarel.Permissions.Enable)
                            End If
                        Else
                            If Settings.SystemSetting.IndoorUnitCount > IndoorMaxUnitToServer Then
                                shtSystem.SetValue(0, 6, IndoorMaxUnitToServer)
                            End If
                            systemSheets.SetMaxValue(0, 6, IndoorMaxUnitToServer)
                            If Settings.SystemSetting.IntegrationServer = Midarel.Permissions.Enable Then
                                shtSystem.SetValue(0, 2, Midarel.Permissions.Disable)
                            End If
                        End If
                End Select

                ' These refreshes run for every system type, not only ZMU, because the gateway
                ' count also changes which server and interface items are visible.
                ChangeServerVisible()
                ChangeServerItem()

                ChangeInterfaceVisible()
                ChangeChannelItem()
            Case 4 'Controller built-in IO
                Select Case Settings.SystemType
                    ' For TCC and TCCM systems, the built-in IO setting affects the server,
                    ' channel and interface sheets, so all of them are refreshed. The demand sheet
                    ' is updated only when the IO is turned off.
                    Case SystemTypes.TCC, SystemTypes.TCCM
                        Dim builtInIO As Integer = CInt(shtSystem.GetValue(e.Position))
                        Settings.SystemSetting.ControllerBuiltInIO = CType(builtInIO, Permissions)

                        ChangeServerVisible()
                        ChangeServerItem()

                        ChangeChannelItem()
                        NumberingInterfaceNo()

                        ChangeInterfaceVisible()
                        ChangeInterfaceItem()

                        ChangeChannelItem()

                        If builtInIO = Permissions.Disable Then
                            Me.ChangeDemandSheet()
                        End If
                    Case SystemTypes.IPDU, SystemTypes.EGW, SystemTypes.ZEM, SystemTypes.EWEB
                        Dim builtInIO As Integer = CInt(shtSystem.GetValue(e.Position))
                        Settings.SystemSetting.ControllerBuiltInIO = CType(builtInIO, Permissions)
                        ' When enabled, the built-in IO channel sheet is filled from Settings.
                        ' When disabled, the built-in IO interface entries in CompliantSetting are
                        ' cleared.
                        If builtInIO = Permissions.Enable Then
                            Dim onOffControllerSheets As New BuiltInIOSheets(BuiltInIoChannelSheet, Settings)
                            onOffControllerSheets.SetValue()
                        Else : Settings.CompliantSetting.BuiltInIOInterfaceClear()
                        End If
                        ChangeChannelItem()
                End Select

            Case 5 ' "Number of IO KIT children"
                ' The IO kit count is used only by TCC and TCCM systems; for other types the
                ' edited value is not stored.
                If Settings.SystemType = SystemTypes.TCC OrElse Settings.SystemType = SystemTypes.TCCM Then
                    NumberingInterfaceNo()
                    Settings.SystemSetting.IOKitCount = CInt(shtSystem.GetValue(e.Position))

                    ChangeServerVisible()
                    ChangeServerItem()

                    ChangeChannelItem()

                    ChangeInterfaceVisible()
                    ChangeInterfaceItem()

                    ChangeChannelItem()
                End If

            Case 6 ' "Number of indoor units"
                Settings.SystemSetting.IndoorUnitCount = CInt(shtSystem.GetValue(e.Position))

            Case 7 'Daily Report
                ' The daily report value is converted with CDate. LeaveEdit makes sure this cell
                ' is not left empty.
                Settings.SystemSetting.DailyReport = CDate(shtSystem.GetValue(e.Position))

            Case 8 ' "Monthly Report"
                Settings.SystemSetting.MonthlyReport = _
                    CInt(shtSystem.GetValue(e.Position))

            Case 9 ' Linkage lock centralized control
                Dim value As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.LinkageLockCentralizedControl = _
                    CType(value, CentralizedControlTypes)

            Case 10 ' "Date time format"
                Dim intValue As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.DateTimeFormat = CType(intValue, DateTimeFormats)

            Case 11 ' "First day of week"
                Dim firstDayOfWeek As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.FirstDayOfWeek = CType(firstDayOfWeek, FirstDayOfWeeks)

            Case 12 'Schedule operation centralized control
                Dim value As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.ScheduleOperationCentralizedControl = _
                    CType(value, CentralizedControlTypes)

            Case 22 'schedule setting unit
                Dim unit As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.ScheduleSettingUnit = CType(unit, ScheduleSettingUnits)

            Case 14 ' "Energy monitoring" 
                Dim energyMonitoring As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.EnergyMonitoring = _
                    CType(energyMonitoring, EnergyMonitorings)

                ' The divide-type combo items depend on the energy-monitoring choice, so they are
                ' rebuilt from _dividTypeComboItems whenever that choice changes.
                Dim systemSheets As New SystemSheets(shtSystem, Settings)
                systemSheets.ChangeDividTypeComboItems(Settings.SystemSetting.EnergyMonitoring, _dividTypeComboItems)

            Case 13 ' "Pulse constant"
                Dim pulseConstant As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.PulseConstants = CType(pulseConstant, Permissions)

            Case 15 ' "Divid type"
                Dim dividType As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.DivideType = CType(dividType, DivideTypes)

            Case 16 ' "Report by bill"
                Dim reportByBill As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.ReportByBill = CType(reportByBill, Permissions)

            Case 23 'filter sign view
                Dim filterSignView As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.FilterSignView = CType(filterSignView, Permissions)

            Case 17
                'Whole building/display mode
                Dim value As Integer = CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.WholeBuildingDisplayMode = CType(value, WholeBuildingDisplayModes)

            Case 18
                'Number of building display buttons
                Settings.SystemSetting.NumberOfBlockDisplayButtons = _
                    CInt(shtSystem.GetValue(e.Position))

            Case 19
                'Number of tenant/display buttons
                Settings.SystemSetting.NumberOfTenantDisplayButtons = _
                    CInt(shtSystem.GetValue(e.Position))

            Case 20
                'Number of area/display buttons
                Settings.SystemSetting.NumberOfAreaDisplayButtons = _
                    CInt(shtSystem.GetValue(e.Position))

            Case 21
                'Number of RC/group indoor display buttons
                Settings.SystemSetting.NumberOfRCGroupIndoorDisplayButtons = _
                    CInt(shtSystem.GetValue(e.Position))

            Case 24
                'Back light save time
                Settings.SystemSetting.BackLightSaveCount = _
                    CInt(shtSystem.GetValue(e.Position))

            Case 25
                Dim value As String = CStr(shtSystem.GetValue(e.Position))
                ' The property to set is found by name: the SystemSettingRows member for this row
                ' must match a SystemSetting property name exactly, or the reflection call cannot
                ' find it.
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, value)

                If _isRun Then Exit Select

                ' The group-name and same-language updates run only for a TCCM system that also
                ' has a ZEB server. They are also skipped while _isRun is set.
                If Not Settings.SystemType = SystemTypes.TCCM OrElse Not Settings.ServerType = ServerTypes.ZEB Then
                    Exit Select
                End If

                SetGroupName()
                Dim systemSheets As New SystemSheets(shtSystem, Settings)
                systemSheets.ChangeSameLanguage()

            Case 26 '御利用の制御ファイル言語
                Dim codeFileLanguage As String = CStr(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.CodeFileLanguage = codeFileLanguage
            Case 27 '表示言語
                Dim displayLagnuage As String = CStr(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.CodeFileLanguage = displayLagnuage

                If _isRun Then Exit Select
                ' Group names are refreshed only for ZEM and EWEB systems, and only when _isRun is
                ' not set.
                Select Case Settings.SystemType
                    Case SystemTypes.ZEM, SystemTypes.EWEB
                        SetGroupName()
                End Select

            Case 28
                'Temperature interval
                Dim temperatureInterval As Integer = _
                    CInt(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.TemperatureInterval = _
                    CType(temperatureInterval, TemperatureIntervals)

            Case 29
                'Temperature unit
                Dim unit As TemperatureUnits = CType(shtSystem.GetValue(e.Position), TemperatureUnits)
                Settings.SystemSetting.TemperatureUnit = unit
                Select Case Settings.SystemType
                    ' For ESS and ZMU systems, the cell at row OutdoorMaxMultiCopySecretMode is
                    ' locked when the unit is Automatic; for every other type it is locked when
                    ' the unit is Fahrenheit.
                    Case Midarel.SystemTypes.ESS, Midarel.SystemTypes.ZMU
                        shtSystem(0, OutdoorMaxMultiCopySecretMode).Enabled = _
                            Not (unit = Midarel.TemperatureUnits.Automatic)
                    Case Else
                        shtSystem(0, OutdoorMaxMultiCopySecretMode).Enabled = _
                            Not (unit = Midarel.TemperatureUnits.Fahrenheit)
                End Select
                ' A locked cell is forced back to TemperatureIntervals.Celsius, so it never keeps
                ' a value the user can no longer edit.
                If Not shtSystem(0, OutdoorMaxMultiCopySecretMode).Enabled Then
                    shtSystem.SetValue(0, OutdoorMaxMultiCopySecretMode, TemperatureIntervals.Celsius)
                End If

                ' Control-mode temperatures and their columns depend on the unit, so they are
                ' recalculated after every unit change.
                Dim controlModeSheets As New ControlModeSheets(ControlModeSheet, Settings)
                controlModeSheets.ChangeInitializeTemperature()
                controlModeSheets.UpdateTemperatureColumns()
                ' Graph minimum and maximum defaults for the new unit are written to row 30 and
                ' row InterfaceAddressEndRowBAC. This happens only when graphs are allowed and
                ' _isRun is not set.
                If SystemDefault.AllowSettingGraph AndAlso Not _isRun Then
                    shtSystem.SetValue(0, 30, TemperatureUtility.GetGraphDisplayMinimum(unit))
                    shtSystem.SetValue(0, InterfaceAddressEndRowBAC, TemperatureUtility.GetGraphDisplayMaximum(unit))
                End If
            Case 30
                'Temperature Setting Graph Display Minimum
                Dim temperatureSettingGraphDisplayMinimum = Convert.ToInt32(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.TemperatureGraphDisplayMinimum = temperatureSettingGraphDisplayMinimum

            Case 31
                'Temperature Setting Graph Display Maximum
                Dim temperatureSettingGraphDisplayMaximum = Convert.ToInt32(shtSystem.GetValue(e.Position))
                Settings.SystemSetting.TemperatureGraphDisplayMaximum = temperatureSettingGraphDisplayMaximum

            Case 32
                'Signal logic
                Dim signalLogicValue As String = CType(shtSystem.GetValue(e.Position), String)
                ' The cell value is read as a string, converted to an integer, and only then cast
                ' to Permissions.
                Settings.SystemSetting.SignalLogic = CType(CInt(signalLogicValue), Permissions)

            Case 33, 34, 35, 36, 37, 38
                ' Rows 33 to 38 hold ProcessFunction values and are stored by their
                ' SystemSettingRows name. DirectCast requires the cell value to already be of that
                ' type.
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, DirectCast(shtSystem.GetValue(e.Position), ProcessFunction))

            Case 39, 40
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, DirectCast(shtSystem.GetValue(e.Position), ReturnMethod))

            Case 41, 42, 54
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, Convert.ToInt32(shtSystem.GetValue(e.Position)))
                ' Changing the event priority (row 42) asks whether existing control objects
                ' should follow; only a Yes answer updates them. The question is not asked while
                ' _isRun is set.
                If e.Position.Row = 42 AndAlso Not _isRun Then
                    'event priority
                    If MessageManager.Show(264, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Dim controlObjectSheets As New ControlObjectSheets(ControlObjectSheet, Settings)
                        controlObjectSheets.UpdateEventPriority()
                    End If
                End If
            Case 43
                'smart manager
                Dim smartManagerChangeType As Permissions = DirectCast(shtSystem.GetValue(e.Position), Permissions)
                Settings.SystemSetting.TogetherSmartManager = smartManagerChangeType
                ' Smart manager and touch controller exclude each other. Each cell stays editable
                ' only while the other one is set to Disable.
                shtSystem(0, 44).Enabled = (smartManagerChangeType = Permissions.Disable)
            Case 44
                'visual touch controller
                Dim togetherTouchControllerPermissions As Permissions = DirectCast(shtSystem.GetValue(e.Position), Permissions)
                Settings.SystemSetting.TogetherTouchController = togetherTouchControllerPermissions
                shtSystem(0, 43).Enabled = (togetherTouchControllerPermissions = Permissions.Disable)
            Case 45
                'remote monitoring ON/OFF
                Settings.SystemSetting.TogetherRemoteMonitoring = DirectCast(shtSystem.GetValue(e.Position), Permissions)
            Case 46
                'remote monitoring
                Settings.SystemSetting.TogetherRemoteMonitoringType = DirectCast(shtSystem.GetValue(e.Position), TogetherSystemType)
            Case 47, 48, 49, 50, 51, 52, 55, 56, 70, 71
                ' These rows all hold Permissions values and are stored by SystemSettingRows name.
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, DirectCast(shtSystem.GetValue(e.Position), Permissions))
            Case 57
                'web reboot time for system
                Settings.SystemSetting.WebRebootTime = CDate(shtSystem.GetValue(e.Position))
            Case 53, 66
                ' Rows 53 and 66 are stored as Boolean values, converted from the cell value.
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, Convert.ToBoolean(shtSystem.GetValue(e.Position)))
            Case 58, 59, 61
                'BACnet
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.BACnetSetting, Convert.ToInt32(shtSystem.GetValue(e.Position)))
            Case 60
                'BACnet
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.BACnetSetting, shtSystem.GetValue(e.Position))
                ' The device instance number in row 61 can be edited only when row 60 is Editable.
                ' In any other case it is reset to 0.
                shtSystem(0, 61).Enabled = _
                (DirectCast(shtSystem.GetValue(e.Position), DeviceInstanceNumberTypes) = DeviceInstanceNumberTypes.Editable)
                If Not shtSystem(0, 61).Enabled Then
                    shtSystem.SetValue(0, 61, 0)
                End If
            Case 62, 63, 64, 65, 68, 69
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, Convert.ToInt32(shtSystem.GetValue(e.Position)))
            Case 67
                'Detail Setting Mode
                Dim detailSettingMode As SettingModeType = DirectCast(shtSystem.GetValue(e.Position), SettingModeType)
                Settings.SystemSetting.DetailSettingMode = detailSettingMode
                ' The detail-setting logic runs only when SystemDefault.DetailSettingMode is on
                ' and the window is not in secret mode.
                If Not SystemDefault.DetailSettingMode OrElse IsSecretMode Then
                    Exit Select
                End If
                ' Row 42 (event priority) can be edited only in detail setting mode 1.
                shtSystem(0, 42).Enabled = (detailSettingMode = 1)
                If _isRun Then
                    Exit Select
                End If
                ' Change display visible follow Detail Setting Mode
                ChangeVisibleDetailSettings()
                ' Mode 0 resets all detail settings. _isRun is set while that runs so the
                ' resulting cell changes skip their prompts and follow-up work. The Finally block
                ' clears the flag even if initialization throws.
                If detailSettingMode = 0 Then
                    Try
                        _isRun = True
                        ' Initialize all detail setting
                        InitializeDetailSettings()
                    Finally
                        _isRun = False
                    End Try
                End If

            Case 72
                ' Local ID and contacts store the displayed text (GetText) rather than the cell
                ' value.
                Settings.SystemSetting.LocalID = shtSystem.GetText(e.Position)
            Case 73, 74, 75, 76, 77, 78, 79, 80, 81, 82
                ' The ten contact rows map onto Contacts indexes 0 to 9; for example, row 75
                ' writes Contacts(2).
                Dim row As Integer = e.Position.Row - 73
                Settings.SystemSetting.Contacts(row) = shtSystem.GetText(e.Position)
            Case Is > SystemSettingRows.Contact10
                ' The rows after the contacts are stored by SystemSettingRows name, like the rows above.
                ReflectionUtils.SetPropertyValue(CType(e.Position.Row, SystemSettingRows).ToString(), Settings.SystemSetting, shtSystem.GetValue(e.Position))
        End Select

        ' The value is now committed, so the saved text used by CellNotify is cleared until the
        ' next EnterEdit stores a new one.
        _oldActiveCellValue = String.Empty


    End Sub

    ''' <summary>
    ''' Sheet system enter Edit mode
    ''' Set active cell value to _oldActiveCellValue.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtSystem_EnterEdit(sender As Object, e As GrapeCity.Win.ElTabelleSheet.EnterEditEventArgs) Handles shtSystem.EnterEdit
        Try
            ' This records the text as it was when editing began, so CellNotify has something to
            ' restore if the first keystroke already goes over the limit.
            _oldActiveCellValue = shtSystem.ActiveCell.Text
        Catch ex As System.Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setting control with max length property
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtSystem_CellNotify(sender As Object, e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) Handles shtSystem.CellNotify
        Try
            ' Only ValueChanged notifications are handled, which means checks run while the user
            ' types, before the value is committed.
            If Not e.Name = CellNotifyEvents.ValueChanged Then
                Return
            End If
            Select Case e.Position.Row
                ' The building name and the ten contact rows are limited by UTF-8 byte count
                ' rather than character count.
                Case 0, _
                    73 To 82
                    ' Multi-byte characters count more than once. For example, with MaxLength 10,
                    ' nine ASCII characters plus one 3-byte character give 12 bytes, so the text
                    ' is rolled back.
                    Dim limitByte As Integer = System.Text.Encoding.UTF8.GetByteCount(shtSystem.ActiveCell.Text)
                    Dim txtCell As TextEditor = CType(shtSystem.ActiveCell.Editor, Editors.TextEditor)
                    ' A MaxLength of 0 turns the check off. Otherwise, text over the limit is
                    ' replaced with the last accepted text and the caret is moved back one place.
                    If txtCell.MaxLength > 0 AndAlso txtCell.MaxLength < limitByte Then
                        Dim index As Integer = txtCell.SelectionStart
                        shtSystem.ActiveCell.Text = _oldActiveCellValue
                        txtCell.SelectionStart = index - 1
                    Else
                        ' Accepted text becomes the new baseline for the next keystroke's check.
                        _oldActiveCellValue = shtSystem.ActiveCell.Text
                    End If
            End Select

        Catch ex As System.Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Load default value when daily report has no value.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtSystem_LeaveEdit(sender As Object, e As GrapeCity.Win.ElTabelleSheet.LeaveEditEventArgs) Handles shtSystem.LeaveEdit
        Try
            ' Only the daily report row (row 7) is checked, and only when its value is empty.
            If shtSystem.ActivePosition.Row <> 7 _
                OrElse shtSystem.ActiveCell.Value IsNot Nothing Then
                Return
            End If

            ' The row error text is set before the question is shown, so the row is marked while
            ' the user decides.
            shtSystem.Rows(shtSystem.ActivePosition.Row).ErrorText = _
                MessageManager.GetMessage(904)

            If MessageManager.Show(902, MessageBoxButtons.OKCancel, _
                MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.OK Then
                ' Choosing OK cancels leaving the cell, so the user stays in the editor to enter a
                ' value.
                e.Cancel = True
            ElseIf shtSystem.EditState Then
                ' Otherwise, if the cell is still being edited, the error is cleared and the
                ' active cell takes shtSystem.CellValue.
                shtSystem.Rows(shtSystem.ActivePosition.Row).ErrorText = String.Empty
                shtSystem.CellPosition = shtSystem.ActivePosition
                shtSystem.ActiveCell.Value = shtSystem.CellValue
            End If

        Catch ex As System.Exception
            ShowException(ex)
        End Try
    End Sub

#End Region

End Class
