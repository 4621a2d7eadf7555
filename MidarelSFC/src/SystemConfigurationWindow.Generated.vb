' Validates the system configuration window's sheets before the settings are accepted, stopping at
' the first failure by moving sheet focus to the offending cell and throwing an
' ApplicationException with a message from MessageManager. CheckChillerRemote checks the system
' sheet and every gateway in one method. CheckMultiRemote runs the same system and server checks
' through separate methods, then the outdoor checks, then the indoor checks, in that fixed order,
' so a later group is never reached once an earlier one throws. Every check reads shared state
' held by the window: Me.Settings, Me.SystemDefault and MessageManager. Each group first builds a
' sheet helper over its sheet and Settings and calls its Check before the field tests here.
Imports Midarel.Entity

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

    ''' <summary>
    ''' Validates the system sheet, then each gateway numbered 1 through GatewayCount. Any rule
    ''' broken throws at once, so only the first error is reported and focused.
    ''' </summary>
    Private Sub CheckChillerRemote()
        ' The helper's Check runs before the building-name and local-ID tests below, so those
        ' tests read Settings only after it.
        Dim sheetSystemSettings As New Sheets.SystemSheets(Me.shtSystem, Me.Settings)
        sheetSystemSettings.Check()

        ' The building name is tested against the configured exclusion string, with SystemType
        ' passed along. On failure, focus goes to the first cell of the system sheet and the
        ' message names row header 0.
        If Utility.StringUtility.HasExclusionCharacter _
            (Me.SystemDefault.ExclusionString, Me.Settings.SystemSetting.BuildingName, Me.Settings.SystemType) Then

            Me.SetSheetFocus(0, 0, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage _
                (MessageCodes.ExclusionCharacter, Me.shtSystem.RowHeaders(0).Caption))
        End If

        ' Any underscore in LocalID is rejected. Focus goes to cell (0, 72), but the message still
        ' uses row header 0's caption.
        If Me.Settings.SystemSetting.LocalID.Contains("_") Then
            Me.SetSheetFocus(0, 72, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage( _
                 MessageCodes.IncludeIllegalCharacter, Me.shtSystem.RowHeaders(0).Caption))
        End If

        Dim sheetServerSettings As New Sheets.ServerSheets(Me.shtServerSetting, Me.Settings)
        sheetServerSettings.Check()

        ' ServerSettings is indexed by a 1-based server number, so index 0 is never read here.
        ' When GatewayCount is 0 the loop body does not run and no gateway is checked.
        For serverNumber As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
            Dim gatewaySetting As ServerSetting = Me.Settings.ServerSettings(serverNumber)

            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, gatewaySetting.Name, Settings.SystemType) Then
                Me.SetSheetFocus(CommonSheetColumns.No, CommonSheetRows.Name, Me.shtServerSetting)
                ' The ExclusionCharacter text is built from nested GetMessage calls. Its result is
                ' then used as a format string, so any placeholder left in it receives the server
                ' sheet's row-header caption.
                Throw New ApplicationException(String.Format _
                    (MessageManager.GetMessage(MessageCodes.ExclusionCharacter, _
                    MessageManager.GetMessage(289, MessageManager.GetMessage(MessageCodes.ServerName))), _
                    Me.shtServerSetting.RowHeaders(ServerSheetRows.No, ServerSheetRows.Name).Caption))
            End If

            ' TryParse only tells whether the text parses as an address. parsedAddress is
            ' discarded, and the Utility checks further down run only after the IP address and
            ' subnet mask have both parsed, along with the default gateway when one is entered.
            Dim isValidIP As Boolean
            Dim parsedAddress As System.Net.IPAddress = Nothing
            isValidIP = System.Net.IPAddress.TryParse(gatewaySetting.IPAddress, parsedAddress)
            If isValidIP = False Then
                Me.SetSheetFocus(ServerSheetColumns.IPAddress, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.IPAddress).Caption))
            End If

            ' The subnet mask passes the same parse test and uses the same message layout as the
            ' IP address, differing only in the column caption and the focused cell.
            isValidIP = System.Net.IPAddress.TryParse(gatewaySetting.SubnetMask, parsedAddress)
            If isValidIP = False Then
                Me.SetSheetFocus(ServerSheetColumns.SubnetMask, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.SubnetMask).Caption))
            End If

            If String.IsNullOrEmpty(gatewaySetting.DefaultGateway.Replace(".", "")) = False Then
                isValidIP = System.Net.IPAddress.TryParse(gatewaySetting.DefaultGateway, parsedAddress)
                If isValidIP = False Then
                    Me.SetSheetFocus(ServerSheetColumns.DefaultGateway, ServerSheetRows.Name, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.DefaultGateway).Caption))
                End If
            End If

            ' Unlike the parse failures, the InvalidIPAddress message carries no row or column
            ' caption.
            If Utility.StringUtility.CheckValidIpAddress(gatewaySetting.IPAddress) = False Then
                Me.SetSheetFocus(ServerSheetColumns.IPAddress, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.InvalidIPAddress))
            End If

            ' A mask that parses but fails CheckValidSubnetMask gets the same message as a mask
            ' that fails to parse.
            If Utility.StringUtility.CheckValidSubnetMask(gatewaySetting.SubnetMask) = False Then
                Me.SetSheetFocus(ServerSheetColumns.SubnetMask, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.SubnetMask).Caption))
            End If

            ' The same blank-gateway rule as above applies. The gateway is checked together with
            ' the IP address and the mask, so a change to any of the three can change the result.
            If String.IsNullOrEmpty(gatewaySetting.DefaultGateway.Replace(".", "")) = False Then
                If Utility.StringUtility.CheckValidDefaultGateway(gatewaySetting.IPAddress, gatewaySetting.SubnetMask, gatewaySetting.DefaultGateway) = False Then
                    Me.SetSheetFocus(ServerSheetColumns.DefaultGateway, ServerSheetRows.Name, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage _
                        (MessageCodes.CharaterNumberBoth, _
                         String.Format("{0} {1}", _
                                       Me.shtServerSetting.RowHeaders _
                                       (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                       Me.MessageManager.GetMessage(MessageCodes.String)), _
                         Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.DefaultGateway).Caption))
                End If
            End If
            ' The test is inverted compared with the checks above: it throws when
            ' CheckPrivateSegmentAddress returns True.
            If Utility.StringUtility.CheckPrivateSegmentAddress(gatewaySetting.IPAddress) Then
                Me.SetSheetFocus(ServerSheetColumns.IPAddress, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.PrivateSegmentAddress))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Runs the four check groups in order: system, server, outdoor, indoor. The first exception
    ''' ends the whole check, so later groups assume the earlier ones passed.
    ''' </summary>
    Private Sub CheckMultiRemote()

        Me.CheckMultiRemoteSystemSettings()

        Me.CheckMultiRemoteServerSettings()

        Me.CheckMultiRemoteOutdoorSettings()

        Me.CheckMultiRemoteIndoorSettings()

    End Sub

    ''' <summary>
    ''' Performs the same system-sheet checks as the start of CheckChillerRemote: helper Check,
    ''' building-name exclusion test, then the underscore test on LocalID.
    ''' </summary>
    Private Sub CheckMultiRemoteSystemSettings()

        Dim sheetSystemSettings As New Sheets.SystemSheets(Me.shtSystem, Me.Settings)
        sheetSystemSettings.Check()

        If Utility.StringUtility.HasExclusionCharacter _
            (Me.SystemDefault.ExclusionString, Me.Settings.SystemSetting.BuildingName, Me.Settings.SystemType) Then

            Me.SetSheetFocus(0, 0, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage _
                (MessageCodes.ExclusionCharacter, Me.shtSystem.RowHeaders(0).Caption))
        End If

        If Me.Settings.SystemSetting.LocalID.Contains("_") Then
            Me.SetSheetFocus(0, 72, Me.shtSystem)
            Throw New ApplicationException(Me.MessageManager.GetMessage( _
                 MessageCodes.IncludeIllegalCharacter, Me.shtSystem.RowHeaders(0).Caption))
        End If

    End Sub

    ''' <summary>
    ''' Performs the same per-gateway checks as the loop in CheckChillerRemote, in the same order:
    ''' name, the three parse tests, then the Utility validity, gateway-consistency and
    ''' private-segment tests.
    ''' </summary>
    Private Sub CheckMultiRemoteServerSettings()

        Dim sheetServerSettings As New Sheets.ServerSheets(Me.shtServerSetting, Me.Settings)
        sheetServerSettings.Check()

        For serverNumber As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
            Dim gatewaySetting As ServerSetting = Me.Settings.ServerSettings(serverNumber)

            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, gatewaySetting.Name, Settings.SystemType) Then
                Me.SetSheetFocus(CommonSheetColumns.No, CommonSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(String.Format _
                    (MessageManager.GetMessage(MessageCodes.ExclusionCharacter, _
                    MessageManager.GetMessage(289, MessageManager.GetMessage(MessageCodes.ServerName))), _
                    Me.shtServerSetting.RowHeaders(ServerSheetRows.No, ServerSheetRows.Name).Caption))
            End If

            Dim isValidIP As Boolean
            Dim parsedAddress As System.Net.IPAddress = Nothing
            ' The parse checks come before the Utility checks further down, so those checks run
            ' only on addresses that parsed.
            isValidIP = System.Net.IPAddress.TryParse(gatewaySetting.IPAddress, parsedAddress)
            If isValidIP = False Then
                Me.SetSheetFocus(ServerSheetColumns.IPAddress, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.IPAddress).Caption))
            End If

            isValidIP = System.Net.IPAddress.TryParse(gatewaySetting.SubnetMask, parsedAddress)
            If isValidIP = False Then
                Me.SetSheetFocus(ServerSheetColumns.SubnetMask, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.SubnetMask).Caption))
            End If

            ' A blank or dots-only default gateway skips both the parse test and, further down,
            ' the consistency test.
            If String.IsNullOrEmpty(gatewaySetting.DefaultGateway.Replace(".", "")) = False Then
                isValidIP = System.Net.IPAddress.TryParse(gatewaySetting.DefaultGateway, parsedAddress)
                If isValidIP = False Then
                    Me.SetSheetFocus(ServerSheetColumns.DefaultGateway, ServerSheetRows.Name, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.DefaultGateway).Caption))
                End If
            End If

            If Utility.StringUtility.CheckValidIpAddress(gatewaySetting.IPAddress) = False Then
                Me.SetSheetFocus(ServerSheetColumns.IPAddress, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.InvalidIPAddress))
            End If

            If Utility.StringUtility.CheckValidSubnetMask(gatewaySetting.SubnetMask) = False Then
                Me.SetSheetFocus(ServerSheetColumns.SubnetMask, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.CharaterNumberBoth, _
                     String.Format("{0} {1}", _
                                   Me.shtServerSetting.RowHeaders _
                                   (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                   Me.MessageManager.GetMessage(MessageCodes.String)), _
                     Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.SubnetMask).Caption))
            End If

            If String.IsNullOrEmpty(gatewaySetting.DefaultGateway.Replace(".", "")) = False Then
                If Utility.StringUtility.CheckValidDefaultGateway(gatewaySetting.IPAddress, gatewaySetting.SubnetMask, gatewaySetting.DefaultGateway) = False Then
                    Me.SetSheetFocus(ServerSheetColumns.DefaultGateway, ServerSheetRows.Name, Me.shtServerSetting)
                    Throw New ApplicationException(Me.MessageManager.GetMessage _
                        (MessageCodes.CharaterNumberBoth, _
                         String.Format("{0} {1}", _
                                       Me.shtServerSetting.RowHeaders _
                                       (ServerSheetRows.No, ServerSheetRows.Name).Caption, _
                                       Me.MessageManager.GetMessage(MessageCodes.String)), _
                         Me.shtServerSetting.ColumnHeaders(ServerSheetColumns.DefaultGateway).Caption))
                End If
            End If
            ' Throws when the test returns True, the reverse of the validity checks above it.
            If Utility.StringUtility.CheckPrivateSegmentAddress(gatewaySetting.IPAddress) Then
                Me.SetSheetFocus(ServerSheetColumns.IPAddress, ServerSheetRows.Name, Me.shtServerSetting)
                Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.PrivateSegmentAddress))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Validates the outdoor sheet: first the unit-count limits, then each tagged row's own fields,
    ''' its connected indoor units, and uniqueness against every other outdoor setting.
    ''' </summary>
    Private Sub CheckMultiRemoteOutdoorSettings()

        Dim sheetOutdoorSetting As New Sheets.OutdoorSheets(Me.shtOutdoor, Me.Settings)
        ' NumberingSerialNoMissing runs before Check and before the duplicate LocalSerialNo
        ' comparison at the end of the row loop, so both work on whatever state it leaves.
        sheetOutdoorSetting.NumberingSerialNoMissing()
        sheetOutdoorSetting.Check()

        ' The limit depends on the server combo box's SelectedIndex. For example, if MaxParentUnit
        ' returns 50 and there are 51 outdoor settings, the check throws and 50 is placed in the
        ' message.
        If Me.Settings.OutdoorSettings.Count > sheetOutdoorSetting.MaxParentUnit(Me.cmbServer.SelectedIndex) Then
            Me.SetSheetFocus(Columns.UnitNames, Rows.DataStartRow, Me.shtOutdoor)
            Throw New ApplicationException(Me.MessageManager.GetMessage _
                (MessageCodes.OutdoorCount, sheetOutdoorSetting.MaxParentUnit(Me.cmbServer.SelectedIndex)))
        End If

        ' SetValue on the custom sheet runs before its MaxRows is read, so the combined count
        ' reflects the rows it sets.
        Dim sheetCustom As New Sheets.CustomSheets(Me.shtCustom, Me.Settings, Parameter.EquipmentEntity)
        sheetCustom.SetValue()
        ' The total is the raw MaxRows of both sheets. For example, 30 outdoor rows plus 10 custom
        ' rows give 40, which is compared with MaximumAllOutdoorCount.
        Dim count As Integer = Me.shtOutdoor.MaxRows + Me.shtCustom.MaxRows
        If count > Me.SystemDefault.MaximumAllOutdoorCount Then
            Me.SetSheetFocus(Columns.UnitNames, Rows.DataStartRow, Me.shtOutdoor)
            Throw New ApplicationException(Me.MessageManager.GetMessage _
                (MessageCodes.AllOutdoorCount, Me.SystemDefault.MaximumAllOutdoorCount))
        End If

        ' Rows from DataStartRow to the last row are scanned. Rows whose Tag is empty or not an
        ' OutdoorSetting are skipped, so only tagged unit rows are validated.
        For rowIndex As Integer = CommonSheetRows.DataStartRow To Me.shtOutdoor.MaxRows - 1
            If Me.shtOutdoor.Rows(rowIndex).Tag Is Nothing = True Then
                Continue For
            End If
            If TypeOf Me.shtOutdoor.Rows(rowIndex).Tag Is OutdoorSetting = False Then
                Continue For
            End If

            ' The assignment relies on the TypeOf test above, which guarantees the Tag is an
            ' OutdoorSetting.
            Dim targetOutdoor As OutdoorSetting = _
                Me.shtOutdoor.Rows(rowIndex).Tag

            ' An InterfaceNo of 0 counts as not entered. The message gives the row as rowIndex +
            ' 1, a 1-based number.
            If targetOutdoor.InterfaceNo = 0 Then
                Me.SetSheetFocus(CommonSheetColumns.Interface, rowIndex, Me.shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.InputAfterStartCharacter, Me.shtOutdoor.ColumnHeaders(CommonSheetColumns.Interface).Caption, rowIndex + 1))
            End If

            ' A LineAddress of 0 likewise counts as missing and gives a fixed message with no row
            ' number.
            If targetOutdoor.LineAddress = 0 Then
                Me.SetSheetFocus(CommonSheetColumns.Address, rowIndex, Me.shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.AddressRange))
            End If

            ' The unit name is the value tested, but focus goes to the GroupID column. The message
            ' combines that column's caption, the corner header caption and the 1-based row
            ' number.
            If Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, targetOutdoor.UnitName, Me.Settings.SystemType) Then
                Me.SetSheetFocus(CommonSheetColumns.GroupID, rowIndex, Me.shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.ExclusionCharacter, _
                     String.Format("{0} {1}{2}", _
                                   Me.shtOutdoor.ColumnHeaders(CommonSheetColumns.GroupID).Caption, _
                                   Me.shtOutdoor.CornerHeaders(0, 0).Caption, _
                                   rowIndex + 1)))
            End If

            Dim capacity As Midarel.Entity.OutdoorCapacity
            ' The capacity entry is looked up by UnitType and CapacityNo. Nothing means that pair
            ' has no master entry, and the row is rejected.
            capacity = Parameter.EquipmentEntity.GetOutdoorCapacity(targetOutdoor.UnitType, targetOutdoor.CapacityNo)
            If capacity Is Nothing Then
                Me.SetSheetFocus(OutdoorSheetColumns.Capacity, rowIndex, Me.shtOutdoor)
                Throw New ApplicationException(MessageManager.GetMessage(MessageCodes.MasterNotFound))
            End If

            ' A row with no connected indoor units is rejected before the connection rules below
            ' are applied.
            Dim indoorList As List(Of IndoorSetting) _
                = Me.Settings.ZoneSetting.GetConnectedIndoorList(targetOutdoor, False)
            If indoorList.Count = 0 Then
                Me.SetSheetFocus(CommonSheetColumns.Address, rowIndex, Me.shtOutdoor)
                Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.ConnectedIndoorUnitNotFound))
            End If

            ' onlySub stays True unless at least one connected indoor unit IsParent. Inside the
            ' loop, a multi outdoor unit linked to a non-multi indoor unit throws at once, even
            ' before all units have been examined.
            Dim onlySub As Boolean = True
            For Each connectedIndoor As IndoorSetting In indoorList

                If targetOutdoor.IsMulti = True AndAlso connectedIndoor.IsMulti = False Then
                    Me.SetSheetFocus(CommonSheetColumns.Address, rowIndex, Me.shtOutdoor)

                    Throw New ApplicationException(Me.MessageManager.GetMessage _
                        (MessageCodes.MultiIndoorConnectFixedAddress))
                End If

                If connectedIndoor.IsParent = True Then
                    onlySub = False
                End If
            Next
            If onlySub = True Then
                Me.SetSheetFocus(CommonSheetColumns.Address, rowIndex, Me.shtOutdoor)

                Throw New ApplicationException(Me.MessageManager.GetMessage _
                    (MessageCodes.ExistsOnlySubIndoor))
            End If

            ' Each unit is compared with every other outdoor setting, so a clash is reported on
            ' the first row of the pair that the scan reaches. The address clash (Server,
            ' InterfaceNo, LineAddress) is tested first. For example, two units on server 1,
            ' interface 2, address 5 report DuplicateAddress even if their serial numbers also
            ' match.
            For Each setting As OutdoorSetting In Me.Settings.OutdoorSettings
                ' Is compares object references, so only the row's own setting is skipped, and a
                ' different setting with identical values is still compared.
                If setting Is targetOutdoor Then
                    Continue For
                End If
                If setting.Server = targetOutdoor.Server AndAlso _
                   setting.InterfaceNo = targetOutdoor.InterfaceNo AndAlso _
                   setting.LineAddress = targetOutdoor.LineAddress Then
                    Me.SetSheetFocus(CommonSheetColumns.Interface, rowIndex, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage(MessageCodes.DuplicateAddress))
                ElseIf setting.Server = targetOutdoor.Server AndAlso _
                    setting.LocalSerialNo = targetOutdoor.LocalSerialNo Then
                    Me.SetSheetFocus(OutdoorSheetColumns.SerialNo, rowIndex, Me.shtOutdoor)
                    Throw New ApplicationException(Me.MessageManager.GetMessage( _
                         MessageCodes.DuplicateLocalSerialNo))
                End If
            Next
        Next

    End Sub

End Class
