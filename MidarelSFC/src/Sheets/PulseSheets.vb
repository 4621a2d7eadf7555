' Binds pulse-meter data to spreadsheet grids. PulseDataSheets writes one row per
' PulseCheckEntity, reading each property named by a PulseDataSheetColumns member by reflection,
' then sets the separators of its numeric editors from the current culture. PulseSheets shows the
' pulse-interface channels of one server setting, with eight consecutive rows per interface (row =
' interface * 8 + channel). Its public methods branch on Settings.SystemType to a web-based,
' touch-screen or compliant variant. SetName writes channel names into the settings objects, and
' SetHeader and SetValue then copy those names into row headers, so names must be set first.
' SetValue also stores each Channel in its row's Tag, which CheckUsedIoFunction depends on.
Imports System.Windows.Forms
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity
Imports System.Globalization
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms
Imports System.ComponentModel
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Setting
Imports PSC.Framework.Util
Imports PSC.Framework.Constants
Imports PSC.Framework.Common
Imports PSC.Framework.Exceptions
Imports PSC.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors


Namespace Sheets

    ''' <summary>
    ''' Read-only style listing of pulse-check results; it takes no Settings and fills itself
    ''' entirely from the list passed in.
    ''' </summary>
    Public Class PulseDataSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' Supplied once at construction and read by SetValue on every call; the list itself is not
        ''' copied.
        ''' </summary>
        Private _pulseCheckList As List(Of PulseCheckEntity)

        Public Sub New(ByVal sheets As SettingSheet, ByVal dataList As List(Of PulseCheckEntity))
            ' Settings is passed as Nothing, so no member of this class may rely on Me.Settings.
            MyBase.New(sheets, Nothing)
            _pulseCheckList = dataList
        End Sub

        Public Overrides Sub SetValue()
            Try
                Me.BeginOperation()

                ' Resetting to zero drops rows left from an earlier call. Each entity then grows
                ' the sheet by one and fills the new last row, so the third entity raises MaxRows
                ' to 3 and writes index 2.
                Me.Sheets.MaxRows = 0
                For Each pulse As PulseCheckEntity In _pulseCheckList
                    Me.Sheets.MaxRows += 1
                    Dim index As Integer = Me.Sheets.MaxRows - 1

                    ' Each enum member serves twice: its numeric value is the column and its name
                    ' is the entity property read. Adding a column therefore needs a matching
                    ' property name on PulseCheckEntity.
                    For Each column As PulseDataSheetColumns In [Enum].GetValues(GetType(PulseDataSheetColumns))
                        Me.Sheets.SetValue(column, index, ReflectionUtils.GetPropertyValue(column.ToString(), pulse))
                    Next
                Next

                ' Only columns 2, 6, 7 and 8 are adjusted; ChangeDisplayFormat returns at once for
                ' any of them whose editor is not a NumberEditor.
                Me.ChangeDisplayFormat(2)
                Me.ChangeDisplayFormat(6)
                Me.ChangeDisplayFormat(7)
                Me.ChangeDisplayFormat(8)
            Finally
                ' Runs in Finally so EndOperation is paired with BeginOperation even when
                ' reflection or SetValue throws part way through.
                Me.EndOperation()
            End Try
        End Sub

        Private Sub ChangeDisplayFormat(ByVal column As Integer)
            ' Non-numeric columns are left untouched, so the caller's fixed column list can
            ' include text columns.
            If Not TypeOf Me.Sheets.Columns(column).Editor Is NumberEditor Then Return
            Dim numberEditor As NumberEditor = CType(Me.Sheets.Columns(column).Editor, NumberEditor)
            Dim str As String = ""
            Dim numberFormat As NumberFormatInfo = NumberFormatInfo.CurrentInfo
            str = numberFormat.NumberDecimalSeparator
            Dim array() As Char = str.ToCharArray()
            ' NumberEditor takes a single Char, so only the first character of the culture's
            ' decimal separator is kept.
            numberEditor.DecimalPoint = array(0)

            str = numberFormat.NumberGroupSeparator
            array = str.ToCharArray()
            numberEditor.Separator = array(0)
            ' The changed editor is assigned back to the column after both separators are set.
            Me.Sheets.Columns(column).Editor = numberEditor
        End Sub

    End Class


    ''' <summary>
    ''' Edits the pulse channels of the configured hardware; rows are channels and the Channel shown
    ''' in a row is kept in its Tag.
    ''' </summary>
    Public Class PulseSheets
        Inherits AbstractSheets

#Region " Constructors "

        ''' <summary>
        ''' Settings is required here because every dispatch method reads Settings.SystemType and
        ''' the per-server settings.
        ''' </summary>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

#End Region

#Region " Overrides "

        ''' <summary>
        ''' Both steps target column 2, the display-name column that SetValueRepeatedly fills. The
        ''' column is hidden for some models and limited in byte length where a limit is configured.
        ''' </summary>
        Public Sub InitializeColumnLayout()
            Me.InitializeColumnHidden()
            Me.InitializeInputLimit()
        End Sub

        Private Sub InitializeColumnHidden()
            Dim mngModel As SystemModelDefaultManager = New SystemModelDefaultManager
            ' Model defaults are looked up by the configured system type and model number.
            Dim model As Entity.SystemModelDefault = mngModel.GetSystemModelDefault(Me.Settings.SystemType, Me.Settings.SystemModelNo, True)

            ' The display-name column is shown only when the model allows grouping pulse channels.
            Me.Sheets.Columns(2).Hidden = Not model.AllowGroupingPulseChannel
        End Sub

        Private Sub InitializeInputLimit()
            Me.InitializeInputLimit(2)
        End Sub

        Private Sub InitializeInputLimit(ByVal columnIndex As Integer)
            ' FindForm returns Nothing before the sheet is placed on a form; an empty form name is
            ' passed in that case.
            Dim formName As String = If(Me.Sheets.FindForm IsNot Nothing, Me.Sheets.FindForm.Name, "")
            ' The column is identified by its index written with the invariant culture, so the
            ' lookup key does not change with the user's locale.
            Dim entity As SheetInputEntity = Me.Sheets.SheetSetting.GetInputLimit(formName, Me.Sheets.Name, columnIndex.ToString(CultureInfo.InvariantCulture), "*", Nothing)

            ' With no configured limit the column editor keeps its current settings.
            If entity Is Nothing Then
                Return
            End If

            ' CType throws InvalidCastException if the column's editor is not a TextEditor, so
            ' this needs column 2 to be a text column.
            Dim editor As TextEditor = CType(Me.Sheets.Columns(columnIndex).Editor, TextEditor)

            ' LimitInputByte becomes the maximum length, and the next line makes it count encoded
            ' bytes rather than characters.
            editor.MaxLength = entity.LimitInputByte
            editor.LengthAsByte = True
            Me.Sheets.Columns(columnIndex).Editor = editor
        End Sub

        ''' <summary>
        ''' Starts from HiddenAll, then un-hides only the rows for the selected setting's active
        ''' interfaces. System types not listed in any case keep the state HiddenAll leaves.
        ''' </summary>
        Public Sub ChangeInterfaceHidden(ByVal selectedIndex As Integer)
            Try
                Me.BeginOperation()

                Me.HiddenAll()
                ' The same three system-type groups are used by SetHeader, SetName and SetValue,
                ' so a new system type must be added to all four.
                Select Case Settings.SystemType
                    Case SystemTypes.SmartWebBMS, SystemTypes.Web
                        Me.ChangeInterfaceHiddenWebBased(selectedIndex)
                    Case SystemTypes.Touch10, SystemTypes.Touch15, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        Me.ChangeInterfaceHiddenTouchScreen(selectedIndex)
                    Case SystemTypes.C_WHS, SystemTypes.C_WMS, SystemTypes.C_WLS, SystemTypes.C_WGS, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Me.ChangeInterfaceHiddenCompliant()
                End Select
            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Captions come from Channel.Name, so SetName must run earlier for the captions to hold
        ''' generated names.
        ''' </summary>
        Public Sub SetHeader(ByVal selectedIndex As Integer)
            Try
                Me.BeginOperation()

                Select Case Settings.SystemType
                    Case SystemTypes.SmartWebBMS, SystemTypes.Web
                        Me.SetHeaderWebBased(selectedIndex)
                    Case SystemTypes.Touch10, SystemTypes.Touch15, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        Me.SetHeaderTouchScreen(selectedIndex)
                    Case SystemTypes.C_WHS, SystemTypes.C_WMS, SystemTypes.C_WLS, SystemTypes.C_WGS, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Me.SetHeaderCompliant()
                End Select
            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Renames channels inside the settings objects for every server or interface of the
        ''' current system type. It does not touch the sheet.
        ''' </summary>
        Public Sub SetName()
            Select Case Settings.SystemType
                Case SystemTypes.SmartWebBMS, SystemTypes.Web
                    Me.SetNameWebBased()
                Case SystemTypes.Touch10, SystemTypes.Touch15, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    Me.SetNameTouchScreen()
                Case SystemTypes.C_WHS, SystemTypes.C_WMS, SystemTypes.C_WLS, SystemTypes.C_WGS, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    Me.SetNameCompliant()
            End Select
        End Sub

        ''' <summary>
        ''' Callers must use the overload below, because the rows shown depend on which server is
        ''' selected.
        ''' </summary>
        Public Overrides Sub SetValue()
            Throw New NotSupportedException()
        End Sub

        ''' <summary>
        ''' selectedIndex picks the entry in ServerSettings for web systems or in
        ''' IntelligentServerSettings for Chinese Touch10. It is not used for controller or
        ''' compliant settings.
        ''' </summary>
        Public Overloads Sub SetValue(ByVal selectedIndex As Integer)
            Try
                Me.BeginOperation()

                Select Case Settings.SystemType
                    Case SystemTypes.SmartWebBMS, SystemTypes.Web
                        Me.SetValueWebBased(selectedIndex)
                    Case SystemTypes.Touch10, SystemTypes.Touch15, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        Me.SetValueTouchScreen(selectedIndex)
                    Case SystemTypes.C_WHS, SystemTypes.C_WMS, SystemTypes.C_WLS, SystemTypes.C_WGS, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Me.SetValueCompliant()
                End Select
            Finally
                Me.EndOperation()
            End Try
        End Sub

#End Region

#Region " Interface Hidden "

        Private Sub ChangeInterfaceHiddenWebBased(ByVal selectedIndex As Integer)
            Dim setting As ServerSetting = Settings.ServerSettings(selectedIndex)

            Me.ChangeInterfaceHiddenRepeatedly(setting)
        End Sub

        Private Sub ChangeInterfaceHiddenTouchScreen(ByVal selectedIndex As Integer)
            ' Chinese Touch10 is handled per intelligent server. Other touch systems use the
            ' single controller setting, and for them a selectedIndex of 1 un-hides nothing.
            If Settings.CountryType = CountryTypes.Chinese AndAlso Settings.SystemType = SystemTypes.Touch10 Then
                Dim setting As ServerSetting = Settings.IntelligentServerSettings(selectedIndex)

                Me.ChangeInterfaceHiddenRepeatedly(setting)
            ElseIf selectedIndex <> 1 Then
                ' Must Controller
                Dim setting As ServerSetting = Settings.ControllerSetting

                Me.ChangeInterfaceHiddenRepeatedly(setting)
            End If
        End Sub

        Private Sub ChangeInterfaceHiddenCompliant()
            Dim setting As ServerSetting = Settings.CompliantSetting

            Me.ChangeInterfaceHiddenRepeatedly(setting)
        End Sub

        ''' <summary>
        ''' Active interfaces are the first PulseCount entries. With PulseCount 2, rows 0 to 15 are
        ''' un-hidden.
        ''' </summary>
        Private Sub ChangeInterfaceHiddenRepeatedly(ByVal setting As ServerSetting)
            Dim stepColumn As Integer

            For i As Integer = 0 To setting.PulseCount - 1
                For j As Integer = 0 To 7
                    ' Interface
                    stepColumn = i * 8 + j
                    Me.Sheets.Rows(stepColumn).Hidden = False
                Next
            Next

            ' Inactive interfaces stay hidden and their four value columns are reset to no
            ' function, zero, empty and zero. With PulseInterface.Length 4 and PulseCount 2, rows
            ' 16 to 31 are cleared.
            For i As Integer = setting.PulseCount To setting.PulseInterface.Length - 1
                For j As Integer = 0 To 7
                    ' Interface
                    stepColumn = i * 8 + j
                    Me.Sheets.SetValue(0, stepColumn, IOFunctions.[Nothing])
                    Me.Sheets.SetValue(1, stepColumn, 0)
                    Me.Sheets.SetValue(2, stepColumn, "")
                    Me.Sheets.SetValue(3, stepColumn, 0)
                Next
            Next
        End Sub

#End Region

#Region " SetHeader "

        Public Sub SetHeaderWebBased(ByVal selectedIndex As Integer)
            Dim setting As ServerSetting = Settings.ServerSettings(selectedIndex)

            Me.SetHeaderRepeatedly(setting, False)
        End Sub

        Public Sub SetHeaderTouchScreen(ByVal selectedIndex As Integer)
            If Settings.CountryType = CountryTypes.Chinese AndAlso Settings.SystemType = SystemTypes.Touch10 Then
                Dim setting As ServerSetting = Settings.IntelligentServerSettings(selectedIndex)

                Me.SetHeaderRepeatedly(setting, False)
            ElseIf selectedIndex <> 1 Then
                ' Must Controller
                Dim setting As ServerSetting = Settings.ControllerSetting

                ' For controller built-in countries, the captions come from
                ' ControllerBuildInSetting's interfaces, while the interface count still comes
                ' from ControllerSetting.PulseCount.
                Me.SetHeaderRepeatedly(setting, Settings.CountryType = CountryTypes.ControllerBuildIn)
            End If
        End Sub

        Public Sub SetHeaderCompliant()
            Dim setting As ServerSetting = Settings.CompliantSetting

            Me.SetHeaderRepeatedly(setting, False)
        End Sub

        ''' <summary>
        ''' Captions go to row-header column 1. Each interface is given eight rows, so an interface
        ''' with more than eight channels would write into the next interface's rows.
        ''' </summary>
        Private Sub SetHeaderRepeatedly(ByVal setting As ServerSetting, ByVal controllerBuiildIn As Boolean)
            Dim relayInterface As RelayInterface
            Dim channel As Channel
            Dim row As Row

            ' Only active interfaces get captions; rows of later interfaces keep their previous
            ' captions.
            For i As Integer = 0 To setting.PulseCount - 1
                If controllerBuiildIn Then
                    relayInterface = Settings.ControllerBuildInSetting.PulseInterface(i)
                Else
                    relayInterface = setting.PulseInterface(i)
                End If

                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    row = Me.Sheets.Rows(i * 8 + j)
                    channel = relayInterface.Channels(j)
                    Me.Sheets.RowHeaders(1, row.Index).Caption = channel.Name
                Next
            Next
        End Sub

#End Region

#Region " SetName "

        ''' <summary>
        ''' Names are generated for every server in ServerSettings, not only the selected one, so
        ''' all servers' headers are consistent.
        ''' </summary>
        Private Sub SetNameWebBased()
            Dim relayInterface As RelayInterface
            Dim channel As Channel

            For i As Integer = 0 To Settings.ServerSettings.Count - 1
                For j As Integer = 0 To Settings.ServerSettings(i).PulseCount - 1
                    relayInterface = Settings.ServerSettings(i).PulseInterface(j)

                    For k As Integer = 0 To relayInterface.Channels.Length - 1
                        channel = relayInterface.Channels(k)
                        ' Server i gets prefix i + 1. The channel suffix is 1-based, so interface
                        ' 3's first channel on server 0 is "WHE-1-3_1".
                        channel.Name = String.Format("WHE-{0}-{1}_{2}", i + 1, relayInterface.InterfaceNo, (k + 1))
                    Next
                Next

            Next
        End Sub

        Private Sub SetNameTouchScreen()
            If Settings.CountryType = CountryTypes.Chinese AndAlso Settings.SystemType = SystemTypes.Touch10 Then
                Dim relayInterface As RelayInterface
                Dim channel As Channel

                ' The loop is bounded by SystemSetting.GatewayCount, so IntelligentServerSettings
                ' must hold at least that many entries.
                For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    For j As Integer = 0 To Settings.IntelligentServerSettings(i).PulseCount - 1
                        relayInterface = Settings.IntelligentServerSettings(i).PulseInterface(j)

                        For k As Integer = 0 To relayInterface.Channels.Length - 1
                            channel = relayInterface.Channels(k)
                            channel.Name = String.Format("WHE-{0}-{1}_{2}", i + 1, relayInterface.InterfaceNo, (k + 1))
                        Next
                    Next
                Next
            Else
                Dim relayInterface As RelayInterface
                Dim channel As Channel


                For i As Integer = 0 To Settings.ControllerSetting.PulseCount - 1
                    ' This new instance is replaced at once by one of the two branches below.
                    relayInterface = New RelayInterface
                    If Settings.CountryType = CountryTypes.ControllerBuildIn Then
                        relayInterface = Settings.ControllerBuildInSetting.PulseInterface(i)
                    Else
                        relayInterface = Settings.ControllerSetting.PulseInterface(i)
                    End If

                    For k As Integer = 0 To relayInterface.Channels.Length - 1
                        channel = relayInterface.Channels(k)
                        ' On Touch10 controllers, interface 2's first channel becomes "WHJ-2_1".
                        ' Other controllers produce "WHE-1-2_1", with the server prefix fixed at
                        ' 1.
                        If Settings.SystemType = SystemTypes.Touch10 Then
                            channel.Name = String.Format("WHJ-{0}_{1}", relayInterface.InterfaceNo, k + 1)
                        Else
                            channel.Name = String.Format("WHE-1-{0}_{1}", relayInterface.InterfaceNo, (k + 1))
                        End If
                    Next
                Next
            End If
        End Sub

        Private Sub SetNameCompliant()
            Dim relayInterface As RelayInterface
            Dim channel As Channel

            ' Compliant systems have one setting, so the server prefix is always 1: interface 5's
            ' third channel is "WHE-1-5_3".
            For i As Integer = 0 To Settings.CompliantSetting.PulseCount - 1
                relayInterface = Settings.CompliantSetting.PulseInterface(i)

                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    channel = relayInterface.Channels(j)
                    channel.Name = String.Format("WHE-1-{0}_{1}", relayInterface.InterfaceNo, (j + 1))
                Next
            Next
        End Sub

#End Region

#Region " SetValue "

        Private Sub SetValueWebBased(ByVal selectedIndex As Integer)
            Dim setting As ServerSetting = Settings.ServerSettings(selectedIndex)

            Me.SetValueRepeatedly(setting, False)
        End Sub

        ''' <summary>
        ''' Unlike the hidden and header variants, the controller branch here has no selectedIndex
        ''' check, so it runs for any index.
        ''' </summary>
        Private Sub SetValueTouchScreen(ByVal selectedIndex As Integer)
            If Settings.CountryType = CountryTypes.Chinese AndAlso Settings.SystemType = SystemTypes.Touch10 Then
                Dim setting As ServerSetting = Settings.IntelligentServerSettings(selectedIndex)

                Me.SetValueRepeatedly(setting, False)
            Else
                ' Must Controller
                Dim setting As ServerSetting = Settings.ControllerSetting

                Me.SetValueRepeatedly(setting, Settings.CountryType = CountryTypes.ControllerBuildIn)
            End If
        End Sub

        Private Sub SetValueCompliant()
            Dim setting As ServerSetting = Settings.CompliantSetting

            Me.SetValueRepeatedly(setting, False)
        End Sub

        ''' <summary>
        ''' Unlike SetHeaderRepeatedly, this walks every PulseInterface entry, not just the first
        ''' PulseCount, so rows of inactive interfaces also get tags and values. Interface 1,
        ''' channel 3 lands in row 11.
        ''' </summary>
        Private Sub SetValueRepeatedly(ByVal setting As ServerSetting, ByVal controllerBuiildIn As Boolean)
            Dim relayInterface As RelayInterface
            Dim channel As Channel
            Dim row As Row

            For i As Integer = 0 To setting.PulseInterface.Length - 1
                If controllerBuiildIn Then
                    relayInterface = Settings.ControllerBuildInSetting.PulseInterface(i)
                Else
                    relayInterface = setting.PulseInterface(i)
                End If

                For j As Integer = 0 To relayInterface.Channels.Length - 1
                    row = Me.Sheets.Rows(i * 8 + j)
                    channel = relayInterface.Channels(j)
                    ' The Channel object is kept in the row so CheckUsedIoFunction can find where
                    ' the row's channel sits in the settings. Rows never reached here keep a
                    ' Nothing tag.
                    row.Tag = channel
                    Me.Sheets.RowHeaders(1, row.Index).Caption = channel.Name

                    ' Columns 0 to 3 hold IO function, pulse constant, display name and serial
                    ' number, in the same order that ChangeInterfaceHiddenRepeatedly clears.
                    Me.Sheets.SetValue(0, row.Index, channel.IOFunction)
                    Me.Sheets.SetValue(1, row.Index, channel.PulseConstants)
                    Me.Sheets.SetValue(2, row.Index, channel.DisplayName)
                    Me.Sheets.SetValue(3, row.Index, channel.SerialNo)
                Next
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Returns True only when ioFunction is IndoorPowerMeter and some indoor or outdoor unit
        ''' uses this row's channel, matched by unique channel number, as its power meter.
        ''' </summary>
        Public Function CheckUsedIoFunction(ByVal rowIndex As Integer, ByVal ioFunction As IOFunctions) As Boolean
            ' Rows that SetValue never filled carry no channel and are reported as unused.
            If Me.Sheets.Rows(rowIndex).Tag Is Nothing Then
                Return False
            End If

            ' Stays -1 when the row's channel is not found among the active interfaces of
            ' ServerSettings.
            Dim uniqueNo As Integer = -1
            Dim isUsed As Boolean
            Dim currentChannel As Channel = CType(Me.Sheets.Rows(rowIndex).Tag, Channel)

            ' Only ServerSettings and each server's first PulseCount interfaces are searched,
            ' whatever the system type.
            For k As Integer = 0 To Me.Settings.ServerSettings.Count - 1
                Dim server As ServerSetting = Me.Settings.ServerSettings(k)

                For i As Integer = 0 To server.PulseCount - 1
                    Dim relay As RelayInterface = server.PulseInterface(i)

                    For j As Integer = 0 To relay.Channels.Length - 1
                        Dim channel As Channel = relay.Channels(j)

                        If currentChannel.Equals(channel) Then
                            If Settings.SystemType = SystemTypes.SmartWebBMS OrElse Settings.SystemType = SystemTypes.Web Then
                                ' Web numbering assumes 4 pulse interfaces per server and 8
                                ' channels per interface, counted from 1. For example, server 1,
                                ' interface 2, channel 3 gives (1*4+2)*8+3+1 = 52.
                                uniqueNo = (k * 4 + i) * 8 + j + 1
                            Else
                                ' Other system types get the number from
                                ' Settings.GetInterfaceUniqueNo, given the server, interface and
                                ' channel indexes.
                                uniqueNo = Settings.GetInterfaceUniqueNo(k, i, j, IFFunctions.Pulse)
                            End If

                            ' Leaves the channel loop; the checks on uniqueNo below then leave the
                            ' interface and server loops, so the first match wins.
                            Exit For
                        End If
                    Next

                    If uniqueNo <> -1 Then
                        Exit For
                    End If
                Next

                If uniqueNo <> -1 Then
                    Exit For
                End If
            Next

            ' Any function other than IndoorPowerMeter reaches the final Return False without
            ' checking.
            Select Case ioFunction
                Case IOFunctions.IndoorPowerMeter
                    ' Indoor units are checked first; the first unit whose power-meter channel
                    ' matches ends the search with True.
                    For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList()
                        If indoor.PowerMeterChannel = uniqueNo Then
                            isUsed = True
                            Return isUsed
                        End If
                    Next

                    ' Outdoor units are checked only if no indoor unit matched.
                    For Each outdoor As OutdoorSetting In Me.Settings.OutdoorSettings
                        If outdoor.PowerMeterChannel = uniqueNo Then
                            isUsed = True
                            Return isUsed
                        End If
                    Next
            End Select

            ' Reached when no unit uses the channel or when the function is not a power-meter
            ' function.
            Return False
        End Function

    End Class

End Namespace
