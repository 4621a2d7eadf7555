' Presents and edits `Settings.BACnetSetting` on a sheet that has one row per `BACnetSettingRows`
' member, with the value in the `BACnetSettingColumns.Data` column. Each row's enum name is also
' the name of the entity property it maps to, read and written through `ReflectionUtils`.
' `SetValue` loads the entity into the sheet, and `SetSettings` writes the visible rows back.
' `SetSecretMode` decides which rows are visible for the current server type, so it must run
' before `SetSettings` if hidden rows are to keep their stored values. `InitializeBACnetSetting`
' replaces the whole entity with per-server-type defaults, and `CheckChangedValue` keeps the
' instance-number cell tied to the device-instance-number choice.
Imports Midarel.SFC.UI.Forms.Control
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.Common
Imports PSC.Framework.Util
Imports PSC.Framework.Attribute
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Resources

Namespace Sheets
    Public Class BACnetSettingSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' Both ports share one default value. `InitializeBACnetSetting` applies it to a fresh
        ''' setting, and it always applies it for Japan regardless of what was stored before.
        ''' </summary>
        Private Const DefaultListeningPort As Integer = 47808
        Private Const DefaultBroadcastPort As Integer = 47808

#Region "Constructor"
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub
#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Every enum member name must match a public property of the entity, because the property
        ''' is found by `value.ToString`. `EndOperation` sits in `Finally`, so the sheet leaves
        ''' operation mode even if a lookup throws partway through the loop.
        ''' </summary>
        Public Overrides Sub SetValue()

            Try

                BeginOperation()

                For Each value As BACnetSettingRows In [Enum].GetValues(GetType(BACnetSettingRows))
                    Me.Sheets.SetValue(CInt(BACnetSettingColumns.Data), CInt(value), ReflectionUtils.GetPropertyValue(value.ToString, Settings.BACnetSetting))
                Next

                ' The two address rows were already written by the loop; they are written again as
                ' text. This matches `SetSettings`, which reads these two rows back through
                ' `GetText` rather than `GetValue`.
                Me.Sheets.SetText(CInt(BACnetSettingColumns.Data), CInt(BACnetSettingRows.CovUnicastAddress), Settings.BACnetSetting.CovUnicastAddress)
                Me.Sheets.SetText(CInt(BACnetSettingColumns.Data), CInt(BACnetSettingRows.DefaultRouter), Settings.BACnetSetting.DefaultRouter)

            Finally
                EndOperation()
            End Try

        End Sub
        ''' <summary>
        ''' `isSecret` True shows the listed rows and False hides them. Some rows are hidden for the
        ''' E1S group no matter what. Example: for `FCU4E1S` with `isSecret` True, the port rows are
        ''' shown at first and then hidden again by the nested `If`, so they end up hidden.
        ''' `AddReliability` is shown.
        ''' </summary>
        Public Sub SetSecretMode(ByVal isSecret As Boolean)

            Try

                ' `EndUpdate` is in `Finally`, so the sheet never stays frozen if a row lookup
                ' throws.
                Sheets.BeginUpdate()

                Select Case Settings.ServerType

                    ' For `DL850E1S` and `VAM10E1S`, the `AddReliability` row is not touched here,
                    ' so it keeps whatever visibility it already had.
                    Case ServerTypes.DL850E1S, ServerTypes.FCU4E1S, ServerTypes.FCUD4E1S, ServerTypes.FCU8E1S, ServerTypes.VAM10E1S

                        Sheets.Rows(BACnetSettingRows.ListeningPort).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.BroadcastPort).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovAddress).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovUnicastDNET).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovUnicastAddress).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.DefaultRouter).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.ConfirmedCovNotification).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.SubscriberProcessID).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.InputPresentValueCopy).Hidden = Not isSecret

                        Sheets.Rows(BACnetSettingRows.CovTransmissionMethod).Hidden = True
                        Sheets.Rows(BACnetSettingRows.DeviceInstanceNumber).Hidden = True
                        Sheets.Rows(BACnetSettingRows.InstanceNumberSetting).Hidden = True

                        If Settings.ServerType = ServerTypes.FCU4E1S OrElse Settings.ServerType = ServerTypes.FCUD4E1S OrElse Settings.ServerType = ServerTypes.FCU8E1S Then
                            Sheets.Rows(BACnetSettingRows.AddReliability).Hidden = Not isSecret
                            Sheets.Rows(BACnetSettingRows.ListeningPort).Hidden = True
                            Sheets.Rows(BACnetSettingRows.BroadcastPort).Hidden = True
                            ' First-column cells from `CovAddress` through `InstanceNumberSetting`
                            ' are unmerged, then merged again only down to `DefaultRouter`, so the
                            ' span follows the rows that stay visible. The result depends on the
                            ' numeric order of the enum members.
                            Sheets.UnMerge(New Range(0, CInt(BACnetSettingRows.CovAddress), 0, CInt(BACnetSettingRows.InstanceNumberSetting)))
                            Sheets.Merge(New Range(0, CInt(BACnetSettingRows.CovAddress), 0, CInt(BACnetSettingRows.DefaultRouter)))
                        End If

                    ' `HiddenAll` runs first, so only the rows named below can appear, and only
                    ' when `isSecret` is True. With False, every row stays hidden.
                    Case ServerTypes.FCU2E1S
                        HiddenAll()
                        Sheets.Rows(BACnetSettingRows.CovAddress).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovUnicastDNET).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovUnicastAddress).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovTransmissionMethod).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.ConfirmedCovNotification).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.SubscriberProcessID).Hidden = Not isSecret

                    ' This is the same as `FCU2E1S`, except that the two port rows are also
                    ' revealed.
                    Case ServerTypes.FCU2E
                        HiddenAll()
                        Sheets.Rows(BACnetSettingRows.ListeningPort).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.BroadcastPort).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovAddress).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovUnicastDNET).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovUnicastAddress).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.CovTransmissionMethod).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.ConfirmedCovNotification).Hidden = Not isSecret
                        Sheets.Rows(BACnetSettingRows.SubscriberProcessID).Hidden = Not isSecret

                    ' These types, like any type not listed, change no row visibility.
                    Case ServerTypes.DLC2500, ServerTypes.MiniSFC4

                End Select

            Finally
                Sheets.EndUpdate()
            End Try


        End Sub

        Public Sub CheckChangingValue(ByVal e As ValueChangingEventArgs)

        End Sub
        ''' <summary>
        ''' Only edits in the `Data` column matter. When `DeviceInstanceNumber` changes, the
        ''' `InstanceNumberSetting` cell is enabled only for `Editable`. When it is disabled, the
        ''' cell is reset to 0 so an old number is not saved with a non-editable choice.
        ''' </summary>
        Public Sub CheckChangedValue(ByVal e As ValueChangedEventArgs)

            If Not e.Position.Column = CInt(BACnetSettingColumns.Data) Then
                Return
            End If

            Select Case e.Position.Row
                Case CInt(BACnetSettingRows.DeviceInstanceNumber)

                    sheets(CInt(BACnetSettingColumns.Data), CInt(BACnetSettingRows.InstanceNumberSetting)).Enabled = DirectCast(Me.Sheets.GetValue(e.Position), DeviceInstanceNumberTypes) = DeviceInstanceNumberTypes.Editable
                    If Not sheets(CInt(BACnetSettingColumns.Data), CInt(BACnetSettingRows.InstanceNumberSetting)).Enabled Then
                        Me.Sheets.SetValue(CInt(BACnetSettingColumns.Data), CInt(BACnetSettingRows.InstanceNumberSetting), 0)
                    End If
            End Select


        End Sub
        ''' <summary>
        ''' Hidden rows are skipped, so their properties keep their current values. Each
        ''' `ValueAttribute` of "INTEGER" or "LONG" converts the cell value first. Example: a "LONG"
        ''' row holding 120 stores the `Int64` value 120. Rows without the attribute store the raw
        ''' cell object.
        ''' </summary>
        Public Sub SetSettings()

            Dim value As Object = Nothing
            For Each row As BACnetSettingRows In [Enum].GetValues(GetType(BACnetSettingRows))

                If Me.Sheets.Rows(CInt(row)).Hidden Then
                    Continue For
                End If

                value = Me.Sheets.GetValue(CInt(BACnetSettingColumns.Data), CInt(row))
                If ValueAttribute.GetValueAttribute(row) IsNot Nothing Then

                    Dim valueType As String = ValueAttribute.GetValueAttribute(row).ToString
                    Select Case True

                        Case valueType.Equals("INTEGER", StringComparison.OrdinalIgnoreCase)
                            value = Convert.ToInt32(value)
                        Case valueType.Equals("LONG", StringComparison.OrdinalIgnoreCase)
                            value = Convert.ToInt64(value)
                    End Select

                End If
                ' Every visible row is first stored from `GetValue`. The two address rows are then
                ' overwritten below with their text.
                ReflectionUtils.SetPropertyValue(row.ToString, Me.Settings.BACnetSetting, value)

                Select Case row
                    Case BACnetSettingRows.CovUnicastAddress, BACnetSettingRows.DefaultRouter
                        ' Underscore characters are stripped from the text, so "_._._._" is stored
                        ' as "...", the same value `InitializeBACnetSetting` gives
                        ' `DefaultRouter`.
                        ReflectionUtils.SetPropertyValue(row.ToString, Me.Settings.BACnetSetting, Me.Sheets.GetText(CInt(BACnetSettingColumns.Data), CInt(row)).Replace("_", String.Empty))
                    Case Else
                        Continue For
                End Select

            Next
        End Sub

        ''' <summary>
        ''' Builds a new entity and replaces `Settings.BACnetSetting` with it at the end. Properties
        ''' not assigned for a server type keep the entity's own defaults, and types not listed get
        ''' an unfilled entity. The existing values are read before the replacement, so the
        ''' assignment must stay last. `isInstantiate` is True when a sheet exists; then the
        ''' device-instance fields, and outside Japan the ports, carry over from the current
        ''' setting.
        ''' </summary>
        Public Sub InitializeBACnetSetting()

            Dim isInstantiate As Boolean = (Not Me.Sheets Is Nothing)
            Dim current As New Midarel.Entity.BACnetSetting

            With current

                Select Case Settings.ServerType

                    Case ServerTypes.DL850E1S, ServerTypes.FCU4E1S, ServerTypes.FCUD4E1S, ServerTypes.FCU8E1S, ServerTypes.VAM10E1S

                        ' Japan forces the default ports and turns `InputPresentValueCopy` on.
                        ' Every other country keeps the stored ports and leaves that flag off.
                        Dim isCountryTypeJapan As Boolean = Settings.CountryType = CountryTypes.Japan

                        If isInstantiate Then
                            .ListeningPort = If(isCountryTypeJapan, DefaultListeningPort, Me.Settings.BACnetSetting.ListeningPort)
                            .BroadcastPort = If(isCountryTypeJapan, DefaultBroadcastPort, Me.Settings.BACnetSetting.BroadcastPort)
                            .DeviceInstanceNumber = Me.Settings.BACnetSetting.DeviceInstanceNumber
                            .InstanceNumberSetting = Me.Settings.BACnetSetting.InstanceNumberSetting

                        Else
                            .ListeningPort = DefaultListeningPort
                            .BroadcastPort = DefaultBroadcastPort
                            .DeviceInstanceNumber = DeviceInstanceNumberTypes.CountryType
                            .InstanceNumberSetting = 0
                        End If

                        .CovAddress = CovSendAddressTypes.Broadcast
                        .CovUnicastDNET = 65535
                        .CovUnicastAddress = "192.168.2.10"
                        .DefaultRouter = "..."
                        .ConfirmedCovNotification = False
                        .SubscriberProcessID = 0
                        .ErrType = "0"

                        .LogLevel = 6
                        .DelLogMonth = 3
                        .DebugPrint = False
                        .CalenderRefresh = False
                        .ReadRangeTimeShift = True
                        .EnableEntry = True
                        .EnableLeave = True
                        .FirstFeedbackValueCopy = True
                        .InputPresentValueCopy = isCountryTypeJapan
                        .AddReliability = False
                        .NotUpdateLimit = 120
                        .NotUpdateLimitIO = 120
                        .MaxLine = 2000
                        .AlarmMaxCount = 60
                        .IndoorCountType = IndoorCountTypes.Normal
                        ' This is True only when the server type is `VAM10E1S`.
                        .CommunicationErrorObject = Settings.ServerType = ServerTypes.VAM10E1S

                    ' Only the COV-related fields are set for these two types; `SetSecretMode`
                    ' exposes a matching set of rows.
                    Case ServerTypes.FCU2E1S, ServerTypes.FCU2E

                        .CovAddress = CovSendAddressTypes.Broadcast
                        .CovUnicastDNET = 65535
                        .CovUnicastAddress = "192.168.2.10"
                        .CovTransmissionMethod = CovTransmissionMethodTypes.Broadcast
                        .ConfirmedCovNotification = False
                        .SubscriberProcessID = 0

                        ' Only `FCU2E` gets explicit ports. `SetSecretMode` also reveals port rows
                        ' for `FCU2E` but not for `FCU2E1S`.
                        If Settings.ServerType = ServerTypes.FCU2E Then
                            .ListeningPort = DefaultListeningPort
                            .BroadcastPort = DefaultBroadcastPort
                        End If

                End Select

            End With

            Settings.BACnetSetting = current
        End Sub

#End Region

    End Class
End Namespace
