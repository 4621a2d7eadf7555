Namespace Entity

    ''' <summary>
    ''' Editing state kept with a settings file: the last numbers handed out and the central
    ''' address check switch.
    ''' </summary>
    Public Class OptionSetting
        ''' <summary>
        ''' Plain auto-properties with default values, so a new settings starts with the check off
        ''' and every number field at 0.
        ''' </summary>
        Public Property CentralAddresCheck As Boolean
        Public Property LastFloorNameNo As Integer
        Public Property LastTenantNameNo As Integer
        Public Property LastAreaNameNo As Integer
        Public Property LastMonthlyReportTenantNameNo As Integer
        ''' <summary>Last outdoor unit number handed out, one a server, comma separated ("0": none yet on one server).</summary>
        Public Property LastOutdoorUnitNo As String = "0"
        ''' <summary>
        ''' Kept as text that defaults to "0", in the same form as LastOutdoorUnitNo, not as an
        ''' Integer.
        ''' </summary>
        Public Property LastLocalIndoorSerialNo As String = "0"
        Public Property LastPowerMeterSerialNo As Integer
    End Class

    ''' <summary>
    ''' Mail sending of the controller.
    ''' </summary>
    Public Class MailSetting
        ''' <summary>
        ''' Each MailSetting makes its own two server entries: SMTP preset to port 25 and POP3 to
        ''' 110, the usual ports of those protocols.
        ''' </summary>
        Public Property SmtpServer As New MailServerSettingEntity With {.PortNumber = 25}
        Public Property Pop3Server As New MailServerSettingEntity With {.PortNumber = 110}
        ''' <summary>The SendAuthenticationMethod value.</summary>
        Public Property SendAuthentication As Integer
        Public Property PopBeforeSmtpCheck As Boolean
        ''' <summary>
        ''' Text fields start as empty strings, not Nothing, so a new setting can be read or written
        ''' without null checks.
        ''' </summary>
        Public Property Address As String = String.Empty
        Public Property Subject As String = String.Empty
        Public Property Body As String = String.Empty
    End Class

    Public Class MailServerSettingEntity
        Public Property IPAddress As String = String.Empty
        ''' <summary>
        ''' Stays 0 unless the creator sets it, as MailSetting does for its two servers.
        ''' </summary>
        Public Property PortNumber As Decimal
        Public Property PortNumberCustomize As Boolean
        Public Property UserID As String = String.Empty
        Public Property Password As String = String.Empty
        ''' <summary>
        ''' A new server entry uses POP authentication and no connection security, which is written
        ''' to the controller as 0.
        ''' </summary>
        Public Property Authentication As PopAuthenticationMethod = PopAuthenticationMethod.Pop
        Public Property UseConnectionSecurity As MailServerConnectionSecurity = MailServerConnectionSecurity.None
    End Class

    ''' <summary>
    ''' BACnet communication values of the system sheet.
    ''' </summary>
    Public Class BACnetSetting
        Public Property DefaultRouter As String = String.Empty
        ''' <summary>
        ''' 47808 is the registered BACnet/IP UDP port, used by default for both listening and
        ''' broadcast.
        ''' </summary>
        Public Property ListeningPort As Integer = 47808
        Public Property BroadcastPort As Integer = 47808
        Public Property DeviceInstanceNumber As DeviceInstanceNumberTypes
        Public Property InstanceNumberSetting As Integer
        ''' <summary>
        ''' COV addressing and transmission both start as broadcast, so the unicast DNET and address
        ''' below stay 0 and empty until someone sets them.
        ''' </summary>
        Public Property CovAddress As CovSendAddressTypes = CovSendAddressTypes.Broadcast
        Public Property CovUnicastDNET As Integer
        Public Property CovUnicastAddress As String = String.Empty
        Public Property CovTransmissionMethod As CovTransmissionMethodTypes = CovTransmissionMethodTypes.Broadcast
        Public Property ConfirmedCovNotification As Boolean
        Public Property SubscriberProcessID As Integer
        Public Property CommunicationErrorObject As Boolean
        Public Property IndoorCountType As IndoorCountTypes = IndoorCountTypes.Normal
        Public Property ErrType As String = "0"
        Public Property LogLevel As Integer = 6
        Public Property DelLogMonth As Integer = 3
        Public Property DebugPrint As Boolean
        Public Property CalenderRefresh As Boolean
        ''' <summary>
        ''' This flag and the three after it are the only Boolean defaults here that start True; the
        ''' others start False.
        ''' </summary>
        Public Property ReadRangeTimeShift As Boolean = True
        Public Property EnableEntry As Boolean = True
        Public Property EnableLeave As Boolean = True
        Public Property FirstFeedbackValueCopy As Boolean = True
        Public Property InputPresentValueCopy As Boolean
        Public Property AddReliability As Boolean
        ''' <summary>Seconds without an update before a value counts as not updated.</summary>
        Public Property NotUpdateLimit As Integer = 120
        ''' <summary>
        ''' Starts at 120, like NotUpdateLimit, but is a separate value that can be set on its own.
        ''' </summary>
        Public Property NotUpdateLimitIO As Integer = 120
        Public Property MaxLine As Integer = 2000
        Public Property AlarmMaxCount As Integer = 60
    End Class

End Namespace
