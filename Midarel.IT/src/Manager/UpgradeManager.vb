' Reads key and version pairs from a version header stream and compares versions between a server
' and an upgrade package. Each Get*Version method seeds a dictionary with the keys it expects and
' passes it to GetVersionBase, which fills in the values it finds, leaving empty strings for keys
' the stream does not contain. Those dictionaries then go to the comparison methods, which either
' compare dot-separated segments, parse the whole value as a decimal, or check only the part
' before the first dot. Read-only accessors expose the key names so callers can index the
' dictionaries.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.ArgumentException
Imports System.Text.RegularExpressions
Imports System.IO
Imports PSC.Framework.Util

Namespace Manager
    ''' <summary>バージョンの検証を取扱う者</summary>
    ''' <remarks>
    ''' Version取得及び、アップグレード可否の検証を行う
    ''' </remarks>
    Public Class UpgradeManager

        ''' <summary>
        ''' Key names serve both as line prefixes in the version stream and as dictionary keys;
        ''' BACnetMACS and ChillerMACS share the text MACS, as do the two SystemManager keys, so a
        ''' single dictionary can hold only one key from each pair.
        ''' </summary>
        Private ReadOnly RomKey As String = "ROM"
        Private ReadOnly WebKey As String = "WEB"
        Private ReadOnly BACnetAacKey As String = "BACnetAAC"
        Private ReadOnly MmsGwKey As String = "mmsGW"
        Private ReadOnly BACnetLibKey As String = "BACnetLib"
        Private ReadOnly BACnetConfigBuilder As String = "ConfigBuilder"
        Private ReadOnly BACnetMACS As String = "MACS"
        Private ReadOnly BACnetSystemManager As String = "SystemManager"
        Private ReadOnly AMTC_ServiceKey As String = "AMTC_Service"
        Private ReadOnly AMTC_UIKey As String = "AMTC_UI"
        Private ReadOnly AMTC_WebBaseKey As String = "AMTC_WebBase"
        Private ReadOnly AMTC_EnergyMonitorKey As String = "AMTC_EnergyMonitor"
        Private ReadOnly ChillerSIRM As String = "SIRM"
        Private ReadOnly ChillerMACS As String = "MACS"
        Private ReadOnly ChillerSystemManager As String = "SystemManager"


#Region " Public Function "

        Public ReadOnly Property GetBACnetAacKey() As String
            Get
                Return BACnetAacKey
            End Get
        End Property
        Public ReadOnly Property GetMmsGwKey() As String
            Get
                Return MmsGwKey
            End Get
        End Property
        Public ReadOnly Property GetBACnetLibKey() As String
            Get
                Return BACnetLibKey
            End Get
        End Property
        Public ReadOnly Property GetBACnetConfigBuilder() As String
            Get
                Return BACnetConfigBuilder
            End Get
        End Property
        Public ReadOnly Property GetBACnetMACS() As String
            Get
                Return BACnetMACS
            End Get
        End Property
        Public ReadOnly Property GetBACnetSystemManager() As String
            Get
                Return BACnetSystemManager
            End Get
        End Property
        Public Function GetRomKey() As String
            Return RomKey
        End Function

        Public Function GetWebKey() As String
            Return WebKey
        End Function

        Public ReadOnly Property GetAmtcServiceKey() As String
            Get
                Return AMTC_ServiceKey
            End Get
        End Property

        Public ReadOnly Property GetAmtcUiKey() As String
            Get
                Return AMTC_UIKey
            End Get
        End Property

        Public ReadOnly Property GetAmtcWebBaseKey() As String
            Get
                Return AMTC_WebBaseKey
            End Get
        End Property

        Public ReadOnly Property GetAmtcEnergyMonitorKey() As String
            Get
                Return AMTC_EnergyMonitorKey
            End Get
        End Property

        Public ReadOnly Property GetChillerSIRM() As String
            Get
                Return ChillerSIRM
            End Get
        End Property

        Public ReadOnly Property GetChillerMACS() As String
            Get
                Return ChillerMACS
            End Get
        End Property

        Public ReadOnly Property GetChillerSystemManager() As String
            Get
                Return ChillerSystemManager
            End Get
        End Property

        ''' <summary>
        ''' Seeds the ROM and WEB keys with empty strings, so those keys are always present for
        ''' CompareRomVersion and CompareWebVersion, which throw ArgumentException on a missing key.
        ''' </summary>
        Public Function GetVersion(ByVal stream As Stream) As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            values.Add(RomKey, "")
            values.Add(WebKey, "")
            Return GetVersionBase(stream, values)
        End Function

        Public Function GetBacVersion(ByVal serverType As ServerTypes, _
                              ByVal stream As Stream) As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            ' The server type selects the keys to read: AAC_ReplaceTCP and MMS_GW each request
            ' four keys, and every other server type requests the AAC, mmsGW and library keys.
            If serverType = ServerTypes.AAC_ReplaceTCP Then
                values.Add(BACnetAacKey, "")
                values.Add(BACnetLibKey, "")
                values.Add(BACnetConfigBuilder, "")
                values.Add(BACnetMACS, "")
            ElseIf serverType = ServerTypes.MMS_GW Then
                values.Add(BACnetAacKey, "")
                values.Add(BACnetLibKey, "")
                values.Add(BACnetMACS, "")
                values.Add(BACnetSystemManager, "")
            Else
                values.Add(BACnetAacKey, "")
                values.Add(MmsGwKey, "")
                values.Add(BACnetLibKey, "")
            End If
            Return GetVersionBase(stream, values)
        End Function

        Public Function GetTscCtVersion(ByVal stream As Stream) As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            values.Add(AMTC_ServiceKey, "")
            values.Add(AMTC_UIKey, "")
            values.Add(AMTC_WebBaseKey, "")
            values.Add(AMTC_EnergyMonitorKey, "")
            Return GetVersionBase(stream, values)
        End Function

        Public Function GetChillerVersion(ByVal stream As Stream) As Dictionary(Of String, String)
            Dim values As New Dictionary(Of String, String)
            values.Add(ChillerSIRM, "")
            values.Add(ChillerMACS, "")
            values.Add(ChillerSystemManager, "")
            Return GetVersionBase(stream, values)
        End Function


        ''' <summary>
        ''' Versionヘッダー情報を読込
        ''' </summary>
        ''' <param name="stream">バージョン情報のストリーム</param>
        ''' <param name="collection">取得項目対象値</param>
        ''' <returns>バージョン</returns>
        Private Function GetVersionBase(ByVal stream As Stream, ByVal collection As Dictionary(Of String, String)) As Dictionary(Of String, String)
            If stream Is Nothing Then Throw New ArgumentNullException("stream")
            ' Disposing the reader also closes the caller's stream, so the stream cannot be read
            ' again after this call.
            Using reader As New StreamReader(stream)
                While reader.EndOfStream = False
                    Dim line As String = reader.ReadLine.Trim
                    If String.IsNullOrEmpty(line) Then Continue While
                    Try
                        ' The keys are copied into a list first, because assigning into the
                        ' dictionary while enumerating its Keys collection would make the loop
                        ' throw.
                        Dim keys = New List(Of String)(collection.Keys)
                        For Each key As String In keys
                            ' Prefix matching ignores case and tests every key, so a line can set
                            ' more than one key when one key is a prefix of another, and a later
                            ' matching line overwrites an earlier value.
                            If line.StartsWith(key, StringComparison.InvariantCultureIgnoreCase) Then
                                If line.IndexOf(":"c) > -1 Then
                                    ' Only the text between the first and second colon is kept,
                                    ' untrimmed; for example, ROM:1.23 stores 1.23, and
                                    ' WEB:2.0:beta stores 2.0.
                                    collection(key) = line.Split(":"c)(1)
                                End If
                            End If
                        Next

                    Finally
                    End Try
                End While
            End Using
            Return collection
        End Function

        ''' <summary>
        ''' 対象となる機器のバージョンの比較を行います
        ''' </summary>
        Public Function CompareTargetVersion(ByVal key As String, ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
            If source Is Nothing Then Throw New ArgumentNullException("source")
            If source.Contains(key) = False Then Throw New ArgumentException("source")
            If destination Is Nothing Then Throw New ArgumentNullException("destination")
            If destination.Contains(key) = False Then Throw New ArgumentException("destination")

            ' Values are trimmed before comparing, so spaces left by GetVersionBase after the
            ' colon do not matter.
            Dim sourceValue As String = source(key).ToString.Trim
            Dim destinationValue As String = destination(key).ToString.Trim
            ' When either side is empty, an ordinal case-insensitive string comparison decides, so
            ' an empty version sorts before any non-empty one and two empty versions are equal.
            If String.IsNullOrEmpty(sourceValue) OrElse String.IsNullOrEmpty(destinationValue) Then
                Return String.Compare(sourceValue, destinationValue, StringComparison.OrdinalIgnoreCase)
            End If

            Dim sourceArray() As String = sourceValue.Split("."c)
            Dim destinationArray() As String = destinationValue.Split("."c)

            Dim sourceArrayElement As String
            Dim destinationArrayElement As String
            Dim result As Int32
            ' Walks as many segments as the longer version has, taking a missing segment as an
            ' empty string; the first pair of segments that differs decides the result.
            For i As Integer = 0 To If(sourceArray.Length > destinationArray.Length, sourceArray.Length, destinationArray.Length) - 1
                sourceArrayElement = If(sourceArray.Length > i, sourceArray(i), String.Empty)
                destinationArrayElement = If(destinationArray.Length > i, destinationArray(i), String.Empty)
                result = 0
                If NumberUtils.IsNumeric(sourceArrayElement) AndAlso _
                            NumberUtils.IsNumeric(destinationArrayElement) Then
                    ' When both segments are numeric they are compared as integers, so 10 ranks
                    ' above 9, where a string comparison would put it below.
                    result = Convert.ToInt32(sourceArrayElement).CompareTo(Convert.ToInt32(destinationArrayElement))
                ElseIf String.IsNullOrEmpty(sourceArrayElement) OrElse _
                        String.IsNullOrEmpty(destinationArrayElement) Then
                    result = String.Compare(sourceArrayElement, destinationArrayElement, StringComparison.OrdinalIgnoreCase)
                Else
                    ' Mixed segments compare their digits as a number first and fall back to the
                    ' remaining letters only on a tie; for example, 12b against 3a compares 12
                    ' with 3 and ranks the first higher, while 3a against 3b ties on 3 and then
                    ' compares a with b.
                    Dim regexNotNumeric As New Regex("[^0-9]")
                    Dim regexNumeric As New Regex("[0-9]")
                    Dim sourceDigits As String = regexNotNumeric.Replace(sourceArrayElement, String.Empty)
                    Dim destinationDigits As String = regexNotNumeric.Replace(destinationArrayElement, String.Empty)
                    If String.IsNullOrEmpty(sourceDigits) OrElse String.IsNullOrEmpty(destinationDigits) Then
                        ' A segment with no digits gives an empty digit string compared ordinally,
                        ' so a letters-only segment ranks below one with digits, and two
                        ' letters-only segments tie here and fall through to the letter
                        ' comparison.
                        result = String.Compare(sourceDigits, destinationDigits, StringComparison.Ordinal)
                    Else
                        result = Convert.ToInt32(sourceDigits).CompareTo(Convert.ToInt32(destinationDigits))
                    End If
                    If result = 0 Then
                        ' This tie-break uses the default culture-sensitive, case-sensitive
                        ' comparison, unlike the ordinal comparisons above.
                        result = String.Compare(regexNumeric.Replace(sourceArrayElement, String.Empty), _
                                                regexNumeric.Replace(destinationArrayElement, String.Empty))
                    End If
                End If
                ' Stops at the first differing segment; when the result comes from a string
                ' comparison it may be any signed value, not only -1, 0 or 1.
                If result <> 0 Then Return result
            Next
            'Versionがすべて一致時
            Return 0
        End Function

        ''' <summary>Romのバージョンの比較を行います</summary>
        ''' <param name="source">比較元</param>
        ''' <param name="destination">比較先</param>
        ''' <returns>
        ''' 比較結果
        ''' (等しい: 0、小さい: -1、大きい: 1)
        ''' </returns>
        Public Function CompareRomVersion(ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
            Dim key As String = RomKey
            If source Is Nothing Then Throw New ArgumentNullException("source")
            If source.Contains(key) = False Then Throw New ArgumentException("source")
            If destination Is Nothing Then Throw New ArgumentNullException("destination")
            If destination.Contains(key) = False Then Throw New ArgumentException("destination")
            Return Me.CompareVersion(key, source, destination)
        End Function

        ''' <summary>WebVersionの比較を行う</summary>
        ''' <param name="source">比較元</param>
        ''' <param name="destination">比較先</param>
        ''' <returns>
        ''' 比較結果
        ''' (等しい: 0、小さい: -1、大きい: 1)
        ''' </returns>
        ''' <remarks>未使用を機にシグニチャを(Stream, Version, Version)から変更
        ''' 待避しておかないと破壊的変更及び大規模での手動改修が発生</remarks>
        Public Function CompareWebVersion(ByVal source As IDictionary, ByVal destination As IDictionary) As Integer
            Dim key As String = WebKey
            If source Is Nothing Then Throw New ArgumentNullException("source")
            If source.Contains(key) = False Then Throw New ArgumentException("source")
            If destination Is Nothing Then Throw New ArgumentNullException("destination")
            If destination.Contains(key) = False Then Throw New ArgumentException("destination")
            Return Me.CompareVersion(key, source, destination)
        End Function

        Private Function CompareVersion(ByVal key As String, ByVal source As IDictionary, ByVal destination As IDictionary) As Integer

            ' Unlike CompareTargetVersion, the whole value is parsed as one decimal, so 1.10
            ' equals 1.1 and 1.9 ranks above 1.10; a value that does not parse becomes
            ' Decimal.MinValue and ranks below every valid version.
            Dim vSource As Decimal = ParseVersion(source(key).ToString)
            Dim vDestination As Decimal = ParseVersion(destination(key).ToString)

            ' 等しい: 0、小さい: -1、大きい: 1
            Return Decimal.Compare(vSource, vDestination)
        End Function

        Private Function ParseVersion(ByVal value As String) As Decimal
            Dim ret As Decimal = Decimal.MinValue
            ' Parsing with the invariant culture makes the dot the decimal separator regardless of
            ' the machine's locale; the Float style also admits surrounding spaces, a sign and
            ' exponents such as 1e2.
            If Not Decimal.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, ret) Then
                ret = Decimal.MinValue
            End If
            Return ret
        End Function

        ''' <summary>アップグレード可否を検証</summary>
        ''' <param name="source">比較元</param>
        ''' <param name="destination">比較先</param>
        ''' <returns>アップグレード可能な場合 True</returns>
        Public Function CanUpgrade(ByVal source As String, ByVal destination As String) As Boolean
            ' An empty value on either side never allows an upgrade.
            If String.IsNullOrEmpty(source) OrElse String.IsNullOrEmpty(destination) Then Return False
            Dim vSource As Decimal = ParseVersion(source)
            Dim vDestination As Decimal = ParseVersion(destination)

            ' An upgrade is allowed only when the integer parts agree; for example, 2.05 to 2.31
            ' is allowed and 2.9 to 3.0 is not. Two values that both fail to parse both become
            ' Decimal.MinValue and therefore count as matching.
            Return Math.Truncate(vSource) = Math.Truncate(vDestination)
        End Function

        ''' <summary>メジャーバージョンアップのチェック</summary>
        ''' <param name="source">比較元(Server)</param>
        ''' <param name="destination">比較先(Zip)</param>
        Public Sub ValidateMajorVersion(ByVal source As IDictionary, ByVal destination As IDictionary)
            If source Is Nothing Then Throw New ArgumentNullException("source")
            If destination Is Nothing Then Throw New ArgumentNullException("destination")

            ' Only keys present in the package dictionary are checked, and the server dictionary
            ' must contain each of them; keys whose package value is empty are skipped.
            For Each key As String In destination.Keys
                If source.Contains(key) = False Then Throw New ArgumentException("source")
                Dim vSource As String = source(key).ToString.Trim
                Dim vDestination As String = destination(key).ToString.Trim
                If String.IsNullOrEmpty(vDestination) Then Continue For

                ' Compares only the text before the first dot, ignoring case, so server 3.12 with
                ' package 3.40 passes while 3.12 against 4.00 throws ApplicationException; an
                ' empty server value gives an empty first segment and fails against any package
                ' whose first segment is non-empty.
                If String.Equals(vSource.Split("."c)(0), vDestination.Split("."c)(0), StringComparison.OrdinalIgnoreCase) = False Then
                    Throw New ApplicationException(String.Format("Versionの先頭が一致しない。 Server:{0} - Zip:{1}", vSource, vDestination))
                End If
            Next
        End Sub

#End Region

    End Class

End Namespace
