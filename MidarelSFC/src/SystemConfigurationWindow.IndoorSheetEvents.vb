' Event handlers for the indoor-unit sheet shtIndoor in the system configuration window, each
' working on the IndoorSetting object stored in a row's Tag. ValueChanged writes an edited cell
' back into that setting by column index, then calls the IndoorSheets and OutdoorSheets helpers to
' renumber and refresh dependent cells, and updates the zone tree. KeyDown and KeyUp track whether
' Ctrl is held in _indoorCtrlPress. KeyDown also clears the central address column and handles
' Ctrl+V of a model name, which it looks up in the equipment master. FillingData reads
' _indoorCtrlPress to replace the sheet's own drag-fill with series or copy fills, and the header
' click handlers sort the sheet.
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.SFC.Action
Imports Midarel.SFC.Presentation
Imports Midarel.SFC.UI.Forms.Control
Imports PSC.Framework.UI.Forms.Util
Imports PSC.Framework.Util
Imports Midarel.Common
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.SFC.Consts
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Presentation.Enumerate

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region " Fields "

#End Region

#Region " Properties "
#End Region

#Region " Methods "

    ''' <summary>
    ''' Stores the edited cell's value in the setting held by the row's Tag, choosing the property
    ''' by column index. It then runs the helper recalculations that depend on that column. Any
    ''' exception, including a cast failure or a missing tree selection, is shown to the user and
    ''' not rethrown.
    ''' </summary>
    Private Sub shtIndoor_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)
        Try

            ' Nothing happens while shtIndoor.Reentrant is False or when the row's Tag is not an
            ' IndoorSetting; the CType on the next lines relies on this check.
            If Not shtIndoor.Reentrant OrElse Not TypeOf shtIndoor.Rows(e.Position.Row).Tag Is IndoorSetting Then
                Return
            End If

            ' The window is marked edited for every accepted row, even when the column matches
            ' none of the cases below, such as column 20.
            Me.IsEdited = True

            Dim i As IndoorSetting = CType(shtIndoor.Rows(e.Position.Row).Tag, IndoorSetting)

            ' Columns 0 to 19 are handled; the Case order is not the column order, for example 10
            ' and 11 come before 9.
            Select Case e.Position.Column
                ''server
                Case 0

                    i.Server = CInt(shtIndoor.GetValue(e.Position))

                    ' Changing the server resets a non-empty parent ID cell (column 6) to 0, so a
                    ' parent chosen under the old server is not kept.
                    If Not String.IsNullOrEmpty(shtIndoor.GetText(6, e.Position.Row)) Then
                        shtIndoor.SetValue(6, e.Position.Row, 0)
                    End If


                    ' The helper is built over the zone selected in ZoneTreeView, so a selected
                    ' node whose Tag is a ZoneComposite is a precondition here and in the other
                    ' cases that create IndoorSheets. Interface items are refreshed before outdoor
                    ' items, and then model IDs are renumbered.
                    Dim indoorSheet As New IndoorSheets(shtIndoor, Me.Settings, CType(Me.ZoneTreeView.SelectedNode.Tag, ZoneComposite))
                    indoorSheet.ChangeInterfaceItem(e.Position.Row)
                    indoorSheet.ChangeOutdoorItem(e.Position.Row)
                    indoorSheet.NumberingModelID()

                    ' Serial numbers are renumbered only for AE50 systems.
                    If Me.Settings.SystemType = SystemTypes.AE50 Then
                        indoorSheet.NumberingSerialNo()
                    End If

                    ' When the row is custom or generic, model IDs on the outdoor sheet are
                    ' renumbered too.
                    If i.IsCustom OrElse i.IsGeneric Then
                        '如果change的是g空调
                        Dim outdoorSheet As New OutdoorSheets(Me.shtOutdoor, Me.Settings)
                        outdoorSheet.NumberingModelID()
                    End If

                    ''interface 
                Case 1
                    ' A combo value of 0 means the user typed text, which is parsed instead. Typed
                    ' "12" gives InterfaceNo 12, typed "ab" gives 0, and a selected value of 3
                    ' gives 3.
                    Dim interfaceValue As Integer = CInt(Me.shtIndoor.GetValue(e.Position))
                    If interfaceValue = 0 Then
                        Dim input As String = Me.shtIndoor.GetText(e.Position)
                        ' TryParse is used only as a test and its result is discarded, so Parse
                        ' runs on the same text afterwards.
                        If Integer.TryParse(input, 0) Then
                            i.InterfaceNo = Integer.Parse(input)
                        Else
                            i.InterfaceNo = 0
                        End If
                    Else
                        i.InterfaceNo = interfaceValue
                    End If
                    Dim indoorSheets As New IndoorSheets(Me.shtIndoor, Me.Settings, CType(Me.ZoneTreeView.SelectedNode.Tag, ZoneComposite))
                    indoorSheets.ChangeOutdoorItem(e.Position.Row)

                    '' central address
                Case 2
                    i.CentralAddress = CInt(shtIndoor.GetValue(e.Position))
                    ' Cases 2, 9 to 14 and 19 pass the updated setting to SetLinkChildrenValue
                    ' after storing the value.
                    Me.SetLinkChildrenValue(i)

                    '' line address
                Case 3
                    i.LineAddress = CInt(shtIndoor.GetValue(e.Position))

                    Dim indoorSheets As New IndoorSheets(Me.shtIndoor, Me.Settings, CType(Me.ZoneTreeView.SelectedNode.Tag, ZoneComposite))
                    indoorSheets.ChangeOutdoorItem(e.Position.Row)
                    ''model no
                Case 4
                    i.ModelNo = CInt(shtIndoor.GetValue(e.Position))
                    ''model id
                Case 5
                    i.ModelID = CInt(shtIndoor.GetValue(e.Position))
                    ' The row header caption mirrors the model ID, so it changes together with the
                    ' setting before the tree is refreshed.
                    Me.shtIndoor.RowHeaders.Item(0, e.Position.Row).Caption = i.ModelID.ToString
                    Me.UpdateTreeDisplay()
                    ''parent id
                Case 6
                    ' The old parent ID is saved before it is overwritten because ChangeIdToParent
                    ' needs both values. The helpers then update the children, and cell enabling
                    ' is refreshed last.
                    Dim oldParentID As Integer = i.ParentID
                    i.ParentID = CInt(shtIndoor.GetValue(e.Position))
                    Dim indoorSheets As New IndoorSheets(Me.shtIndoor, Me.Settings, CType(Me.ZoneTreeView.SelectedNode.Tag, ZoneComposite))
                    indoorSheets.ChangeIdToParent(i, oldParentID)
                    indoorSheets.ChangeChildExistParent(i)
                    indoorSheets.ChangeChildrenValue(i)
                    indoorSheets.ChangeCellEnabled(e.Position.Row)
                    Me.UpdateTreeDisplay()
                    ''indoor unit model
                Case 7
                    i.ModelName = CStr(shtIndoor.GetValue(e.Position))
                    Dim indoorSheets As New IndoorSheets(Me.shtIndoor, Me.Settings, CType(Me.ZoneTreeView.SelectedNode.Tag, ZoneComposite))
                    indoorSheets.NumberingModelID()

                    ' Enabling works by moving CellPosition and then setting CellEnabled, so each
                    ' position must be set before its CellEnabled. This also moves the sheet's
                    ' current cell. Columns 16 and 17, the general-purpose interface values, are
                    ' enabled only for PACBLC and PACBLP models.
                    Me.shtIndoor.CellPosition = New GrapeCity.Win.ElTabelleSheet.Position(16, e.Position.Row)
                    Me.shtIndoor.CellEnabled = If(i.ModelType = ModelTypes.PACBLC OrElse i.ModelType = ModelTypes.PACBLP, True, False)
                    shtIndoor.CellPosition = New GrapeCity.Win.ElTabelleSheet.Position(17, e.Position.Row)
                    shtIndoor.CellEnabled = If(i.ModelType = ModelTypes.PACBLC OrElse i.ModelType = ModelTypes.PACBLP, True, False)
                    ' For any other model, both cells are emptied and their display format is
                    ' switched with True. For PACBLC or PACBLP, the format is switched with False,
                    ' and a setting value of 0.0 is written as 0 so the cell shows a number.
                    If Not (i.ModelType = ModelTypes.PACBLC OrElse i.ModelType = ModelTypes.PACBLP) Then
                        'dio cells clear
                        shtIndoor.SetValue(16, e.Position.Row, Nothing)
                        shtIndoor.SetValue(17, e.Position.Row, Nothing)
                        indoorSheets.ChangeGeneralPurposeDisplayFormat(16, e.Position.Row, True)
                        indoorSheets.ChangeGeneralPurposeDisplayFormat(17, e.Position.Row, True)
                    Else
                        indoorSheets.ChangeGeneralPurposeDisplayFormat(16, e.Position.Row, False)
                        indoorSheets.ChangeGeneralPurposeDisplayFormat(17, e.Position.Row, False)
                        If i.GeneralPurposeInterfaceIndoor = 0.0 Then
                            shtIndoor.SetValue(16, e.Position.Row, 0)
                        End If
                        If i.GeneralPurposeInterfaceOutdoor = 0.0 Then
                            shtIndoor.SetValue(17, e.Position.Row, 0)
                        End If
                    End If

                    ' Outdoor model IDs are renumbered after every model change here, unlike the
                    ' server case, which renumbers them only for custom or generic rows.
                    Dim outdoorSheets As New OutdoorSheets(Me.shtOutdoor, Me.Settings)
                    outdoorSheets.NumberingModelID()

                    ' The input range and DIO setting are refreshed last, after the model type and
                    ' cells 16 and 17 have been settled.
                    indoorSheets.ChangeInputRange(e.Position.Row)
                    indoorSheets.ChangeDioIndoorSetting(e.Position.Row)
                    ''indoor unit name
                Case 8
                    i.UnitName = CStr(shtIndoor.GetValue(e.Position))
                    Me.UpdateTreeDisplay()
                    ''Tenant No.
                Case 10
                    i.TenantNo = CInt(shtIndoor.GetValue(e.Position))
                    Me.SetLinkChildrenValue(i)
                    Me.UpdateTreeDisplay()
                    ''Area No.
                Case 11
                    i.AreaNo = CInt(shtIndoor.GetValue(e.Position))
                    Me.SetLinkChildrenValue(i)
                    Me.UpdateTreeDisplay()
                    ''Floor No.
                Case 9
                    i.FloorNo = CInt(shtIndoor.GetValue(e.Position))
                    Me.SetLinkChildrenValue(i)
                    Me.UpdateTreeDisplay()
                Case 12
                    i.DoorLockChannel = CInt(shtIndoor.GetValue(e.Position))
                    Me.SetLinkChildrenValue(i)
                Case 13
                    i.FireAlarmChannel = CInt(shtIndoor.GetValue(e.Position))
                    Me.SetLinkChildrenValue(i)
                Case 14
                    i.PowerMeterChannel = CInt(shtIndoor.GetValue(e.Position))
                    ' Column 20 receives the IO number that GetPowerMeterIoNo derives from the
                    ' chosen power meter channel.
                    Dim ioNo As Integer = Me.GetPowerMeterIoNo(i.PowerMeterChannel)
                    Me.shtIndoor.SetValue(20, e.Position.Row, ioNo)
                    Me.SetLinkChildrenValue(i)
                    ''file write
                Case 15
                    Dim value As Integer = CInt(shtIndoor.GetValue(e.Position))
                    ' The integer is cast to Permissions with no range check, so any stored number
                    ' becomes the FileWrite value.
                    i.FileWrite = CType(value, Permissions)
                Case 16
                    i.GeneralPurposeInterfaceIndoor = Convert.ToDouble(shtIndoor.GetValue(e.Position))
                Case 17
                    i.GeneralPurposeInterfaceOutdoor = Convert.ToDouble(shtIndoor.GetValue(e.Position))
                Case 18
                    i.OutdoorUnitNo = CInt(shtIndoor.GetValue(e.Position))
                Case 19
                    i.LocalSerialNo = CInt(shtIndoor.GetValue(e.Position))
                    Me.SetLinkChildrenValue(i)
            End Select

            ' These run after every accepted change, whichever column it was in: the remembered
            ' active cell value is cleared and _isChangeControlIndoor is set.
            Me._oldActiveCellValue = String.Empty
            Me._isChangeControlIndoor = True
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Ctrl state, Delete/Back on the central address column, and Ctrl+V of a model
    ''' name into the model column.
    ''' </summary>
    Private Sub shtIndoor_KeyDown(sender As Object, e As KeyEventArgs) Handles shtIndoor.KeyDown
        ' This Static cache lives as long as the window instance. It maps a pasted model name to
        ' the IndoorSetting resolved for it, so repeated pastes of the same name skip the
        ' equipment master scan.
        Static indoorModelCache As New Dictionary(Of String, IndoorSetting)

        Try

            ' Ctrl is only recorded here; FillingData reads the flag and KeyUp clears it.
            If e.KeyCode = Keys.ControlKey Then
                Me._indoorCtrlPress = True
                Return
            End If

            ' Keys are ignored when there is no active row.
            If Me.shtIndoor.ActivePosition.Row < 0 Then
                Return
            End If

            Select Case e.KeyCode

                Case Keys.Delete, Keys.Back

                    ' Delete and Back act only on column 2, the central address; other columns
                    ' keep the sheet's default behaviour.
                    If Me.shtIndoor.ActivePosition.Column <> 2 Then

                        Return

                    End If

                    ' In edit mode, the editor value is cleared first and then the stored cell
                    ' value. Marking the key handled stops the default deletion.
                    If Me.shtIndoor.EditState Then

                        'edit模式下的delete 将delete最后一个字符
                        Me.shtIndoor.ActiveCell.Value = Nothing
                    End If
                    Me.shtIndoor.SetValue(2, Me.shtIndoor.ActivePosition.Row, Nothing)
                    e.Handled = True
                Case Keys.V

                    ' Only Ctrl+V on column 7, the model name, is intercepted; all other pastes
                    ' fall through to the sheet.
                    If Not e.Control Then

                        Return

                    End If

                    If Me.shtIndoor.ActivePosition.Column <> 7 Then

                        Return

                    End If

                    e.Handled = True

                    ' The row setting is cast without a type check. llIndoor is a fresh setting
                    ' that carries the clipboard text as its model name while it is resolved.
                    Dim i As IndoorSetting = CType(Me.shtIndoor.Rows(Me.shtIndoor.ActivePosition.Row).Tag, IndoorSetting)
                    Dim llIndoor As New IndoorSetting
                    llIndoor.ModelName = Clipboard.GetText()

                    Dim exist As Boolean = False
                    ' On a cache hit the cached setting is reused as found. On a miss, the
                    ' equipment master is scanned for a capacity whose name matches exactly, with
                    ' case-sensitive ordinal comparison.
                    If indoorModelCache.ContainsKey(llIndoor.ModelName) Then
                        llIndoor = indoorModelCache.Item(llIndoor.ModelName)
                        exist = True
                    Else
                        For Each llIndoorModel As IndoorModel In Parameter.EquipmentEntity.Indoor
                            For Each llCapacity As IndoorCapacity In llIndoorModel.Capacity
                                If Not llCapacity.Name.Equals(llIndoor.ModelName, StringComparison.Ordinal) Then
                                    Continue For
                                End If
                                ' Unit types are tried in enum order. The first one that the
                                ' system can connect, and whose bits are all set in the capacity's
                                ' UnitType, fills in the model type, capacity number and unit type
                                ' and is cached. If the model itself is not connectable, the loop
                                ' ends with those fields still at their defaults.
                                For Each llUnitType As UnitTypes In [Enum].GetValues(GetType(UnitTypes))

                                    If Me.SystemDefault.ConnectableIndoorUnit.Contains(llUnitType) Then
                                        If (llCapacity.UnitType And llUnitType) = llUnitType Then
                                            If Not Me.SystemDefault.ConnectableIndoorModel.Contains(CType(CInt(llIndoorModel.No), ModelTypes)) Then
                                                Exit For
                                            End If
                                            llIndoor.ModelType = CType(CInt(llIndoorModel.No), ModelTypes)
                                            llIndoor.CapacityNo = llCapacity.No
                                            llIndoor.UnitType = llUnitType
                                            indoorModelCache.Add(llIndoor.ModelName, llIndoor)

                                            Exit For
                                        End If


                                    End If
                                Next
                                ' exist becomes True on the first capacity whose name matches,
                                ' even when no unit type was accepted. The check before applying
                                ' the paste then rejects it because UnitType and ModelType are
                                ' still default, and later capacities with the same name are never
                                ' examined.
                                exist = True
                                Exit For
                            Next
                            If exist Then
                                Exit For
                            End If
                        Next
                    End If

                    'unit = 256的checker
                    If llIndoor.UnitType = IndoorMaxUnitToServer AndAlso llIndoor.ModelType = ModelTypes.PACBLP Then
                        ' A PACBLP unit whose UnitType equals IndoorMaxUnitToServer is accepted
                        ' only if a DIO OnOffPulse channel carries the same name as the model.
                        Dim setFlag As Boolean = False
                        'DIO SETTING
                        'In case of BL200 expansion board, be connected without being already set for DIO on CSB, also set control center address.
                        For i3 As Integer = 0 To Me.Settings.ControllerSetting.DigitalIOCount - 1
                            ' Each digital IO board is searched in order. The first channel with a
                            ' matching name sets CapacityNo to the unique interface number built
                            ' from board index i3 and the channel's position in Channels, and the
                            ' search stops.
                            Dim ioConfig As RelayInterface = Me.Settings.ControllerSetting.DigitalIOInterface(i3)
                            For Each ch As Channel In ioConfig.GetChannelList(IOFunctions.OnOffPulse)
                                If ch.Name = llIndoor.ModelName Then
                                    Dim channelIndex As Integer = Array.IndexOf(ioConfig.Channels, ch)
                                    llIndoor.CapacityNo = Me.Settings.GetInterfaceUniqueNo(0, i3, channelIndex, IFFunctions.Dio)
                                    setFlag = True
                                    Exit For
                                End If
                            Next
                            If setFlag Then
                                Exit For
                            End If
                        Next

                        ' Even with a matching channel, the paste is refused when an indoor
                        ' setting in the zone settings is already PACBLP with the same CapacityNo.
                        If setFlag Then
                            'if the dio is set
                            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                                If indoor.ModelType = ModelTypes.PACBLP AndAlso indoor.CapacityNo = llIndoor.CapacityNo Then
                                    exist = False
                                    Exit For
                                End If
                            Next
                        Else
                            'the dio is not set
                            exist = False
                        End If
                    End If



                    ' The pasted model is applied only when it resolved to a non-zero unit type
                    ' and a model type other than None; otherwise the keystroke is swallowed and
                    ' nothing changes.
                    If exist AndAlso llIndoor.UnitType <> CType(0, UnitTypes) AndAlso llIndoor.ModelType <> ModelTypes.None Then
                        ' isGAircon records whether the row was neither custom nor generic before
                        ' the change. Together with the check after the new type is copied in,
                        ' column 18 is reset to 0 only when a regular row becomes custom or
                        ' generic.
                        Dim isGAircon As Boolean = If(i.IsCustom OrElse i.IsGeneric, False, True)

                        ' This flag is captured before ModelType is overwritten, so a row that
                        ' leaves PACBLP can be detected below.
                        Dim oldPacblpFlag As Boolean = (i.ModelType = ModelTypes.PACBLP)

                        i.UnitType = llIndoor.UnitType
                        i.ModelType = llIndoor.ModelType
                        i.CapacityNo = llIndoor.CapacityNo
                        '增加g空调判断

                        If isGAircon Then
                            If i.IsCustom OrElse i.IsGeneric Then

                                'When selecting the model to change from the product master 
                                'Add process normally to control center address of General-purpose interface [0x80000]of  
                                'The model type of g aircon initialized to initial value.
                                shtIndoor.SetValue(18, Me.shtIndoor.ActivePosition.Row, 0)
                            End If
                        End If

                        'When selecting the model to change from the product master 
                        'Add process of  central control address of BL200 product of
                        'If a B product without central control address of B200 product was changed to ordinary 
                        'After the product of NON BL200 model of central control address will be free processing.
                        If oldPacblpFlag AndAlso i.ModelType <> ModelTypes.PACBLP Then
                            ' Column 2 is the central address column in ValueChanged. It is
                            ' cleared only when the row leaves PACBLP.
                            shtIndoor.SetValue(2, Me.shtIndoor.ActivePosition.Row, Nothing)
                        End If

                        ' On AE200 systems, the control mode is re-initialized for the new model
                        ' from the temperature unit and the server type.
                        If Me.Settings.SystemType = SystemTypes.AE200 Then
                            i.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(i, Me.Settings.SystemSetting.TemperatureUnit, Me.Settings.ServerType)
                        End If

                        ' The name is written into the cell only after the unit type, model type
                        ' and capacity number have been set on the row's setting.
                        shtIndoor.SetValue(Me.shtIndoor.ActivePosition, llIndoor.ModelName)


                    End If


            End Select


        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With KeyDown, this keeps _indoorCtrlPress True only while Ctrl is held down over the sheet.
    ''' </summary>
    Private Sub shtIndoor_KeyUp(sender As Object, e As KeyEventArgs) Handles shtIndoor.KeyUp
        If e.KeyCode = Keys.ControlKey Then
            Me._indoorCtrlPress = False
            Return
        End If
    End Sub

    ''' <summary>
    ''' Replaces the sheet's drag-fill for some columns; the Finally block resets IsRunning and
    ''' calls EndOperation on every exit, including the early returns.
    ''' </summary>
    Private Sub shtIndoor_FillingData(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.FillingDataEventArgs) Handles shtIndoor.FillingData
        Try
            If Not shtIndoor.Reentrant Then
                Return
            End If

            Select Case e.OriginalRange.LeftColumn
                ' Filling column 8, the unit name, with Ctrl held creates a series, but only when
                ' the source text ends in a digit. Without Ctrl or with another last character,
                ' the default fill runs.
                Case 8
                    If Not Me._indoorCtrlPress Then
                        Return
                    End If
                    Dim originalValue As String = Me.shtIndoor(e.OriginalRange.Position.Column, e.OriginalRange.Position.Row).Text
                    If String.IsNullOrEmpty(originalValue) OrElse
                        Not NumberUtils.IsNumeric(originalValue.Substring(originalValue.Length - 1, 1)) Then
                        Return
                    End If

                    Me.shtIndoor.BeginOperation()
                    Me.shtIndoor.IsRunning = True
                    ' NoAction stops the sheet's own fill, so only the SetValue calls below change
                    ' cells.
                    e.ActionType = ActionType.NoAction

                    ' With the source at the top, rows are filled downward, each getting the
                    ' current text before IncrementString is applied. Rows 4 to 6 with the source
                    ' in row 4 are written in the order 4, 5, 6. Otherwise rows are written
                    ' bottom-up using DecrementString, so range 3 to 6 with the source in row 6 is
                    ' written 6, 5, 4, 3.
                    If e.OriginalRange.Position.Row = e.CurrentRange.TopRow Then
                        For i As Integer = e.CurrentRange.TopRow To e.CurrentRange.BottomRow
                            shtIndoor.SetValue(e.CurrentRange.LeftColumn, i, originalValue)
                            originalValue = StringUtils.IncrementString(originalValue)
                        Next
                    Else
                        For i As Integer = e.CurrentRange.BottomRow To e.CurrentRange.TopRow Step -1
                            shtIndoor.SetValue(e.CurrentRange.LeftColumn, i, originalValue)
                            originalValue = StringUtility.DecrementString(originalValue)
                        Next
                    End If

                Case 7
                    ' Filling the model column needs no Ctrl. A PACBLP source row cancels the
                    ' whole fill; otherwise its unit type, model type and capacity number are
                    ' copied to each other row in the range.
                    Dim originalSetting As IndoorSetting = CType(shtIndoor.Rows(e.OriginalRange.TopRow).Tag, IndoorSetting)
                    If originalSetting.ModelType = ModelTypes.PACBLP Then
                        e.Cancel = True
                    Else
                        ' Here isGAircon is judged from the source row, unlike KeyDown, which
                        ' checks the target row before the change. A target's column 18 is reset
                        ' to 0 when the source is regular and the target is custom or generic
                        ' after the copy.
                        Dim isGAircon As Boolean = If(originalSetting.IsCustom OrElse originalSetting.IsGeneric, False, True)
                        Me.shtIndoor.BeginOperation()
                        Me.shtIndoor.IsRunning = True
                        e.ActionType = ActionType.NoAction
                        For i As Integer = e.CurrentRange.TopRow To e.CurrentRange.BottomRow
                            If e.OriginalRange.Position.Row <> i Then
                                Dim setting As IndoorSetting = CType(shtIndoor.Rows(i).Tag, IndoorSetting)
                                setting.UnitType = originalSetting.UnitType
                                setting.ModelType = originalSetting.ModelType
                                setting.CapacityNo = originalSetting.CapacityNo


                                If isGAircon Then
                                    If setting.IsCustom OrElse setting.IsGeneric Then
                                        Me.shtIndoor.SetValue(18, i, 0)
                                    End If
                                End If

                                If Me.Settings.SystemType = SystemTypes.AE200 Then
                                    setting.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(setting, Me.Settings.SystemSetting.TemperatureUnit, Me.Settings.ServerType)
                                End If
                                shtIndoor.SetValue(e.CurrentRange.LeftColumn, i, originalSetting.ModelName)
                            End If
                        Next
                    End If
                ' Other columns are filled only with Ctrl held and only when the column uses a
                ' SuperiorComboEditor. The source's raw value is copied unchanged into every other
                ' row of the range.
                Case Else
                    If Not Me._indoorCtrlPress Then
                        Return
                    End If

                    If Not TypeOf Me.shtIndoor.Columns(e.OriginalRange.LeftColumn).Editor Is SuperiorComboEditor Then
                        Return
                    End If

                    Dim originalValue As Object = shtIndoor.GetValue(e.OriginalRange.Position)

                    Me.shtIndoor.BeginOperation()
                    Me.shtIndoor.IsRunning = True
                    e.ActionType = ActionType.NoAction


                    For i As Integer = e.CurrentRange.TopRow To e.CurrentRange.BottomRow
                        If e.OriginalRange.Position.Row <> i Then
                            shtIndoor.SetValue(e.CurrentRange.LeftColumn, i, originalValue)
                        End If
                    Next


            End Select
        Catch ex As Exception
            Me.ShowException(ex)
        Finally
            Me.shtIndoor.IsRunning = False
            Me.shtIndoor.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the sheet by column 5, the model ID; no zone is passed to the helper.
    ''' </summary>
    Private Sub shtIndoor_NoHeaderClick(sender As Object, e As ClickEventArgs)
        Try
            Dim cds As New IndoorSheets(shtIndoor, Me.Settings, Nothing)
            cds.Sort(5)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the sheet by whichever column header was clicked, again with no zone passed to the
    ''' helper.
    ''' </summary>
    Private Sub shtIndoor_HeaderClick(sender As Object, e As ClickEventArgs)
        Try
            Dim ids As New IndoorSheets(shtIndoor, Me.Settings, Nothing)
            ids.Sort(e.Column)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub




#End Region


End Class
