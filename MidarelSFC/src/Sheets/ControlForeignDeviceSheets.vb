' Edits `Settings.ControlCommunicationSetting.ForeignDevices` as a sheet with one row per device.
' Each row's `Tag` holds its entity, which keeps the sheet rows and the list in step. `SetValue`
' rebuilds the rows, and `Add` and `Remove` change the list and the sheet together. `CheckAdd`
' enforces the model's device limit before adding, `CheckChangingValue` rejects duplicate IP
' addresses, `GetChangedValue` copies edited cells into the entities, and `Check` validates every
' row. The transmission interval is shared: one merged cell spans all rows and every device holds
' the same value.
Imports Midarel.SFC.UI.Forms.Control
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports PSC.Framework.Util
Imports PSC.Framework.Attribute
Imports PSC.Framework.UI.Forms
Imports GrapeCity.Win.ElTabelleSheet

Namespace Sheets
    Public Class ControlForeignDeviceSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' This is the option key looked up in the system model defaults to find the maximum device
        ''' count.
        ''' </summary>
        Private Const KeyMaxForeignDevice As String = "MaxForeignDevice"

#Region "Constructors"

        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Setting `MaxRows` to 0 discards the old rows before rebuilding. `Reentrant` is False
        ''' while values are written, so `CheckChangingValue` skips its duplicate-IP check during
        ''' the load.
        ''' </summary>
        Public Overrides Sub SetValue()

            Try
                Me.BeginOperation()
                Me.Sheets.Reentrant = False

                Me.Sheets.MaxRows = 0
                Dim row As Integer
                For Each device As ControlForeignDeviceEntity In Settings.ControlCommunicationSetting.ForeignDevices
                    row = Me.Sheets.MaxRows
                    Me.Sheets.MaxRows += 1
                    Me.Sheets.Rows(row).Tag = device
                    Dim key As ControlForeignDeviceSettingColumns
                    For Each value As Object In [Enum].GetValues(GetType(ControlForeignDeviceSettingColumns))
                        key = CType(value, ControlForeignDeviceSettingColumns)

                        Select Case key

                            Case ControlForeignDeviceSettingColumns.IPAddress, ControlForeignDeviceSettingColumns.SubnetMask
                                ' Address columns go through `CheckAddressString`. An empty result
                                ' shows the placeholder text "_._._._"; otherwise the checked
                                ' string is set as the value.
                                Dim IPString As String = ReflectionUtils.GetPropertyValue(key.ToString, device).ToString
                                Dim IPv4Code As String = Utility.StringUtility.CheckAddressString(IPString)
                                If String.IsNullOrEmpty(IPv4Code) Then
                                    Me.Sheets.SetText(CInt(key), row, "_._._._")
                                Else
                                    Me.Sheets.SetValue(CInt(key), row, IPv4Code)
                                End If

                            Case Else
                                ' Each other column is filled by reflection, so the column enum
                                ' names must match the entity's property names.
                                Me.Sheets.SetValue(CInt(key), row, ReflectionUtils.GetPropertyValue(key.ToString, device))
                        End Select

                    Next
                Next

                ' The interval column is merged over all rows so it shows a single value. With no
                ' rows, nothing is merged.
                If Me.Sheets.MaxRows > 0 Then
                    Me.Sheets.Merge(New Range(ControlForeignDeviceSettingColumns.TransmissionInterval, 0, ControlForeignDeviceSettingColumns.TransmissionInterval, Me.Sheets.MaxRows - 1))
                End If

            Finally
                Me.Sheets.Reentrant = True
                Me.EndOperation()
            End Try


        End Sub


        ''' <summary>
        ''' Appends one row and makes its IP cell active. `No` is 1-based, for example the row at
        ''' index 2 gets `No` 3. The first device takes the interval editor's `MinValue`. Later
        ''' devices copy device 0's interval and the merge is widened to the new last row. The early
        ''' `Return` still runs `EndOperation`.
        ''' </summary>
        Public Overrides Sub Add()

            Try
                Me.BeginOperation()

                Me.Sheets.MaxRows += 1
                Dim row As Integer = Me.Sheets.MaxRows - 1
                Me.Sheets.ActivePosition = New Position(ControlForeignDeviceSettingColumns.IPAddress, row)

                Dim device As New ControlForeignDeviceEntity With {.No = row + 1}
                ' The entity is added to the list and tied to the row through `Tag`. `Remove` and
                ' `GetChangedValue` depend on that link.
                Settings.ControlCommunicationSetting.ForeignDevices.Add(device)
                Me.Sheets.Rows(row).Tag = device
                Me.Sheets.SetValue(CInt(ControlForeignDeviceSettingColumns.PortNo), row, device.PortNo)

                If Me.Sheets.MaxRows = 1 Then
                    Dim editor As Editors.NumberEditor = CType(Me.Sheets.Columns(ControlForeignDeviceSettingColumns.TransmissionInterval).Editor, Editors.NumberEditor)
                    device.TransmissionInterval = Convert.ToInt32(editor.MinValue)
                    Me.Sheets.SetValue(CInt(ControlForeignDeviceSettingColumns.TransmissionInterval), row, device.TransmissionInterval)
                    Return
                End If

                device.TransmissionInterval = Settings.ControlCommunicationSetting.ForeignDevices(0).TransmissionInterval
                Me.Sheets.Merge(New Range(ControlForeignDeviceSettingColumns.TransmissionInterval, 0, ControlForeignDeviceSettingColumns.TransmissionInterval, Me.Sheets.MaxRows - 1))

            Finally
                Me.EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' Deletes each selected row and its entity. Each removal shifts the later rows up, so the
        ''' index is reduced by the number already removed. Example: with rows 1 and 3 selected in
        ''' that order, row 1 goes first and the old row 3 is then at index 2. Afterwards `No` is
        ''' renumbered from 1, and the shared interval is rewritten into row 0, which shows the
        ''' merged value.
        ''' </summary>
        Public Overrides Sub Remove()

            Try
                Me.BeginOperation()
                Dim rowList As List(Of Integer) = Me.Sheets.GetSelectedRowIndexList()
                Dim count As Integer = 0
                For Each row As Integer In rowList
                    Dim current As Row = Me.Sheets.Rows(row - count)
                    Dim device As ControlForeignDeviceEntity = CType(current.Tag, ControlForeignDeviceEntity)
                    Settings.ControlCommunicationSetting.ForeignDevices.Remove(device)
                    Me.Sheets.RemoveRow(current.Index, 1, False)
                    count += 1
                Next

                For i As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim device As ControlForeignDeviceEntity = CType(Me.Sheets.Rows(i).Tag, ControlForeignDeviceEntity)
                    device.No = i + 1
                Next

                If Me.Sheets.MaxRows > 0 Then
                    Me.Sheets.SetValue(CInt(ControlForeignDeviceSettingColumns.TransmissionInterval), 0, Settings.ControlCommunicationSetting.ForeignDevices(0).TransmissionInterval)
                End If

            Finally
                Me.EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' Stops at the first bad cell and throws `InadequateInputException` carrying its column
        ''' and row. Address cells must parse as an IP address, and port and interval cells must not
        ''' be blank.
        ''' </summary>
        Public Overrides Sub Check()

            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                For column As Integer = 0 To Me.Sheets.MaxColumns - 1
                    Select Case column
                        Case CInt(ControlForeignDeviceSettingColumns.IPAddress), CInt(ControlForeignDeviceSettingColumns.SubnetMask)
                            '' 形式チェック
                            Dim str As String = Me.Sheets.GetText(column, row)
                            Dim ip As System.Net.IPAddress = Nothing
                            If Not System.Net.IPAddress.TryParse(str, ip) Then
                                Throw New InadequateInputException(CInt(MessageID.M218), Me.Sheets, column, row)
                            End If

                        Case CInt(ControlForeignDeviceSettingColumns.PortNo), CInt(ControlForeignDeviceSettingColumns.TransmissionInterval)
                            '' 未入力チェック
                            '' 転送間隔は最上行以外に表示されないので、最上行のみチェック
                            If column <> CInt(ControlForeignDeviceSettingColumns.TransmissionInterval) OrElse row <= 0 Then
                                If String.IsNullOrEmpty(Me.Sheets.GetText(column, row).Trim) Then
                                    Throw New InadequateInputException(Me.GetMessage(MessageID.M214, Me.Sheets.ColumnHeaders(column).Caption, (row + 1)), Me.Sheets, column, row)
                                End If
                            End If

                    End Select
                Next
            Next

        End Sub

        ''' <summary>
        ''' 追加可能かどうかのチェックを行います。
        ''' </summary>
        Public Sub CheckAdd()
            ' If the model defines no limit option, any number of devices may be added. Otherwise
            ' adding is refused once the row count has reached the limit; for example, a limit of
            ' 5 with 5 rows throws. The message names the parent tab page's text, or else the
            ' interval column caption.
            Dim manager As New Manager.SystemModelDefaultManager
            Dim defaultValue As Entity.SystemModelDefault = manager.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)
            Dim item As KeyValueEntity = defaultValue.Options.GetKeyValueEntity(KeyMaxForeignDevice)
            If item Is Nothing Then
                Exit Sub
            End If

            If Convert.ToInt32(item.Value) <= Me.Sheets.MaxRows Then

                Dim caption As String
                If TypeOf Me.Sheets.Parent Is System.Windows.Forms.TabPage Then
                    caption = Me.Sheets.Parent.Text
                Else
                    caption = Me.Sheets.ColumnHeaders(ControlForeignDeviceSettingColumns.TransmissionInterval).Caption
                End If
                Throw New ApplicationException(Me.GetMessage(MessageID.M276, caption))
            End If
        End Sub

        ''' <summary>
        ''' Only the IP address column is checked, and not while `Reentrant` is False. Underscores
        ''' are removed from the typed text, and text made only of dots counts as empty and is
        ''' allowed. The result is compared exactly with the `IPAddress` of every other row's
        ''' entity, which `GetChangedValue` stores with underscores removed.
        ''' </summary>
        Public Sub CheckChangingValue(ByVal e As ValueChangingEventArgs)

            Dim position As Position = e.Position
            Select Case position.Column

                Case ControlForeignDeviceSettingColumns.IPAddress
                    '' IPアドレスのユニークチェック

                    '' PPG連動中は行わない（値セットの関係）
                    If Not Me.Sheets.Reentrant Then
                        Return
                    End If

                    Dim IPv4Code As String = Me.Sheets.ActiveCell.Text.Replace("_", String.Empty)
                    If String.IsNullOrEmpty(IPv4Code.Replace(".", String.Empty)) Then
                        Return
                    End If

                    Dim row As Integer
                    For row = 0 To Me.Sheets.MaxRows - 1
                        If row <> e.Position.Row Then
                            Dim device As ControlForeignDeviceEntity = CType(Me.Sheets.Rows(row).Tag, ControlForeignDeviceEntity)
                            If String.Equals(IPv4Code, device.IPAddress) Then
                                Throw New ApplicationException(Me.GetMessage(MessageID.M247))
                            End If
                        End If
                    Next

            End Select

        End Sub

        ''' <summary>
        ''' Copies one edited cell into the row's entity. Addresses are stored with underscores
        ''' removed and the port is stored as `Int32`. An interval edit is written to every device
        ''' in the list, because one merged cell stands for all of them.
        ''' </summary>
        Public Sub GetChangedValue(ByVal position As Position)

            Dim device As ControlForeignDeviceEntity = CType(Me.Sheets.Rows(position.Row).Tag, ControlForeignDeviceEntity)
            Dim column As ControlForeignDeviceSettingColumns = CType(position.Column, ControlForeignDeviceSettingColumns)
            Select Case column
                Case ControlForeignDeviceSettingColumns.IPAddress, ControlForeignDeviceSettingColumns.SubnetMask
                    ReflectionUtils.SetPropertyValue(column.ToString, device, Me.Sheets.GetText(position).Replace("_", String.Empty))
                Case ControlForeignDeviceSettingColumns.PortNo
                    ReflectionUtils.SetPropertyValue(column.ToString, device, Convert.ToInt32(Me.Sheets.GetValue(position)))

                Case ControlForeignDeviceSettingColumns.TransmissionInterval
                    For Each foreignDevice As ControlForeignDeviceEntity In Settings.ControlCommunicationSetting.ForeignDevices
                        foreignDevice.TransmissionInterval = Convert.ToInt32(Me.Sheets.GetValue(position))
                    Next
            End Select
        End Sub

#End Region

    End Class
End Namespace
