Imports System.Globalization
Imports System.Text.RegularExpressions
Imports PSC.Framework.Net

Namespace Entity

    ''' <summary>
    ''' One device that a job runs against: its address and name, its system and server type, the
    ''' job (operation, truncate groups, restore folder), the versions read back from the device,
    ''' and the values the script steps hand to each other by key (parameters). It is the device of
    ''' the script events (INetDevice).
    ''' </summary>
    Public Class ServerEntity
        Implements INetDevice

        Private _parameters As New Dictionary(Of String, Object)()
        Private _prohibitedTime As String() = New String(1) {}

        Public Sub New()
        End Sub

        ''' <param name="name">The name of the device (the programs pass the address typed by the user).</param>
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        ''' <summary>IP address the connections and pings go to.</summary>
        Public Property Address As String
        Public Property Name As String
        Public Property SystemType As SystemTypes
        Public Property ServerType As ServerTypes
        Public Property Operation As OperationTypes
        Public Property TruncateGroup As TruncateGroup
        ''' <summary>Folder that holds the archives a restore or an upgrade reads.</summary>
        Public Property RestoreDirectory As String

        Public Property Version As String
        Public Property Release As DateTime
        Public Property UIVersion As String
        Public Property UIRelease As DateTime
        Public Property WebVersion As String
        Public Property WebRelease As DateTime
        Public Property EMVersion As String
        Public Property EMRelease As DateTime
        Public Property Language As String

        Public Property Netmask As String
        Public Property Gateway As String
        Public Property MonthlyReport As String

        ''' <summary>Start (0) and end (1) of the time in which the device refuses settings.</summary>
        Public Property ProhibitedTime(ByVal index As Integer) As String
            Get
                Return _prohibitedTime(index)
            End Get
            Set(ByVal value As String)
                _prohibitedTime(index) = value
            End Set
        End Property

        ''' <summary>Job data of the running script (its layout is the script's business).</summary>
        Public Property State As Object

        ''' <summary>Stores value under key; a later call with the same key replaces it.</summary>
        Public Sub SetParameter(ByVal key As String, ByVal value As Object)
            SyncLock _parameters
                _parameters(key) = value
            End SyncLock
        End Sub

        ''' <summary>The value stored under key, or Nothing when there is none.</summary>
        Public Function GetParameter(ByVal key As String) As Object
            Dim value As Object = Nothing
            SyncLock _parameters
                _parameters.TryGetValue(key, value)
            End SyncLock
            Return value
        End Function

        ''' <summary>
        ''' Reads the main (ROM) version and its release date from the text the device answers to its
        ''' version command: the first line that holds a version number (digits with at least one
        ''' dot, e.g. "Ver 1.23" or "V2.05.01a") gives Version, and a date on that line
        ''' ("(24/05/10)", "2024/05/10" or "2024-05-10", year first) gives Release. Without a date
        ''' Release is DateTime.MinValue.
        ''' </summary>
        ''' <exception cref="ApplicationException">The text holds no version number.</exception>
        Public Sub SetRomInformation(ByVal rom As String)
            If rom Is Nothing Then Throw New ArgumentNullException("rom")
            For Each line As String In rom.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim dateMatch As Match = DateExpression.Match(line)
                ' The date is taken out first so that its digits are not read as the version.
                Dim rest As String = If(dateMatch.Success, line.Remove(dateMatch.Index, dateMatch.Length), line)
                Dim versionMatch As Match = VersionExpression.Match(rest)
                If Not versionMatch.Success Then
                    Continue For
                End If
                Version = versionMatch.Groups("version").Value
                Release = DateTime.MinValue
                If dateMatch.Success Then
                    Dim year As String = dateMatch.Groups("year").Value
                    If year.Length = 2 Then year = "20" & year
                    Dim value As DateTime
                    If DateTime.TryParseExact(String.Format("{0}/{1}/{2}", year, dateMatch.Groups("month").Value.PadLeft(2, "0"c), dateMatch.Groups("day").Value.PadLeft(2, "0"c)),
                                              "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then
                        Release = value
                    End If
                End If
                Return
            Next
            Throw New ApplicationException("No ROM version in the device's answer.")
        End Sub

        Private Shared ReadOnly VersionExpression As New Regex("(?<![\d.])[Vv]?(?:er\.?\s*)?(?<version>\d+(?:\.\d+)+[A-Za-z0-9]*)")
        Private Shared ReadOnly DateExpression As New Regex("(?<year>\d{4}|\d{2})[/-](?<month>\d{1,2})[/-](?<day>\d{1,2})")

        ''' <summary>A copy with its own parameters (the values themselves are shared).</summary>
        Public Function Clone() As ServerEntity
            Dim value As ServerEntity = DirectCast(Me.MemberwiseClone(), ServerEntity)
            value._prohibitedTime = DirectCast(_prohibitedTime.Clone(), String())
            SyncLock _parameters
                value._parameters = New Dictionary(Of String, Object)(_parameters)
            End SyncLock
            Return value
        End Function

    End Class

End Namespace
