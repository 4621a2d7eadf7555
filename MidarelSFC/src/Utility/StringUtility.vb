' String helpers for validating sheet input: a per-system excluded-character check, decrementing a
' trailing number, IPv4 address, mask and gateway checks, and a case-insensitive enum name lookup.
' The address checks share one pipeline. System.Net.IPAddress.TryParse must accept an IPv4 value,
' FixAddressString then rewrites it as four dotted decimal parts without leading zeros, and the
' text is split on AddressSplitChar into parts that are counted against 4.
' CheckValidDefaultGateway calls CheckValidIpAddress and CheckValidSubnetMask before comparing
' bits, and GetSubnetMaskLength does no checking of its own. All members are Shared, and the two
' fields are only read.
Imports System.Text.RegularExpressions
Imports PSC.Framework.Util

Namespace Utility
    ''' <summary>文字列を便利にするクラス</summary>
    ''' <remarks></remarks>
    Public Class StringUtility

#Region " Private Fields "

        ''' <summary>
        ''' 改行OR終端コードチェックの文字列
        ''' </summary>
        Private Shared CheckNewLineString As String = "\n"

        ''' <summary>
        ''' アドレスの区切り文字
        ''' </summary>
        Private Shared AddressSplitChar As Char = "."c

#End Region

#Region " Constructor "

#End Region

#Region " Public Methods "
        ''' <summary>除外文字が含まれているかチェックする</summary>
        ''' <param name="exclusionString">除外文字列</param>
        ''' <param name="value">チェック対象文字列</param>
        ''' <param name="system">システム区分</param>
        ''' <returns>除外文字が含まれている場合はTrue</returns>
        ''' <remarks>共通ライブラリのTccj.Common.Util.StringUtils.HasExclusionCharacterは改修しないように再度作成</remarks>
        Public Overloads Shared Function HasExclusionCharacter(ByVal exclusionString As String, ByVal value As String, ByVal system As SystemTypes) As Boolean
            ' Three rule sets are chosen by system. This group adds the CheckNewLineString test to
            ' the library check, the next group adds a scan for character codes 0 to 31, and every
            ' other system gets the library check alone.
            If system = SystemTypes.MultiSET _
                OrElse system = SystemTypes.MultiHotelSET _
                OrElse system = SystemTypes.FCU _
                OrElse system = SystemTypes.MultiPackage Then


                '共通ライブラリのロジックレベル
                '上記のシステムは文字列中に改行コードはない
                If Not (PSC.Framework.Util.StringUtils.HasExclusionCharacter(exclusionString, value) _
                       OrElse value.Contains(CheckNewLineString)) Then
                    Return False
                End If

                Return True
            ElseIf system = SystemTypes.TemperatureSetting _
                     OrElse system = SystemTypes.OutdoorInformation _
                     OrElse system = SystemTypes.WaterTemperature Then

                '共通ライブラリのロジックレベル
                If PSC.Framework.Util.StringUtils.HasExclusionCharacter(exclusionString, value) Then
                    Return True
                End If

                '制御文字
                For index = 0 To 31
                    ' Codes 0 to 31 are the C0 control characters, tab, line feed and carriage
                    ' return among them, and Char.ConvertFromUtf32 turns each code into a
                    ' one-character string for Contains. For example, a value holding a tab (code
                    ' 9) returns True here even when the library check passes.
                    If value.Contains(Char.ConvertFromUtf32(index)) = True Then '制御文字
                        Return True
                    End If
                Next index

                Return False
            Else
                ' Every SystemTypes value not named in the two groups above falls through to the
                ' library rule alone.
                Return PSC.Framework.Util.StringUtils.HasExclusionCharacter(exclusionString, value)
            End If
        End Function

        ''' <summary>
        ''' 文字列末尾の数値をデクリメントする
        ''' </summary>
        ''' <param name="value">デクリメント元の文字列</param>
        ''' <returns>デクリメントした文字列</returns>
        ''' <remarks></remarks>
        Public Shared Function DecrementString(ByVal value As String) As String
            ' The trailing run of digits is decremented with borrowing while keeping its width:
            ' "A10" becomes "A09" and "X100" becomes "X099". A lone "0" stays "0" instead of going
            ' negative.
            If String.IsNullOrEmpty(value) Then Return "0"
            Dim result As String = String.Empty
            Dim i As Integer
            ' Walks backwards and collects characters while each one alone passes
            ' NumberUtils.IsNumeric, so result holds the trailing digit run in its original order.
            For i = value.Length - 1 To 0 Step -1
                Dim tmp As String = value.Substring(i, 1)
                If Not NumberUtils.IsNumeric(tmp) Then
                    Exit For
                End If
                result = tmp & result
            Next i
            ' If the collected run is not accepted as numeric, nothing is decremented; the whole
            ' original text is kept and "0" is appended.
            If Not NumberUtils.IsNumeric(result) Then
                Return value & "0"
            End If
            ' digits is stored least significant first, because Insert at 0 reverses the order, so
            ' index j counts up from the ones place; for example, "120" becomes [0, 2, 1].
            Dim digits As New List(Of Integer)
            For Each c As Char In result.ToCharArray()
                ' The character code minus the code of "0" maps the digit "7" to 7.
                Dim num As Integer = Convert.ToByte(c) - Convert.ToByte("0"c)
                digits.Insert(0, num)
            Next c
            ' The ones place is decremented first. A place that drops below 0 becomes 9 (10 + -1)
            ' and takes 1 from the next place, and isBorrowed keeps that next place from being
            ' decremented a second time. Trace for "100": [0,0,1] gives ones 9 and tens -1, then
            ' tens 9 and hundreds 0, then hundreds 0 stops the loop, giving [9,9,0].
            Dim isBorrowed As Boolean = False
            For j As Integer = 0 To digits.Count - 1
                Dim digit As Integer = digits(j)
                If Not isBorrowed Then
                    digit -= 1
                End If
                If digit < 0 Then
                    digits(j) = 10 + digit
                    If digits.Count > j + 1 Then
                        digits(j + 1) -= 1
                        isBorrowed = True
                    Else
                        ' The most significant place has nothing to borrow from, so a value below
                        ' 0 there is clamped to 0; this is how a lone "0" stays "0".
                        digits(j) = 0
                    End If
                Else
                    digits(j) = digit
                    Exit For
                End If
            Next j

            ' Back to most significant first. Leading zeros are kept, so the run keeps its width
            ' ("100" gives "099").
            digits.Reverse()
            Dim decrementedResult As String = String.Empty
            For k As Integer = 0 To digits.Count - 1
                decrementedResult &= digits(k).ToString()
            Next k

            ' The part before the digit run is re-attached unchanged, so "Room10" becomes
            ' "Room09".
            Dim decrementedString As String = value.Substring(0, value.Length - result.Length) & decrementedResult

            Return decrementedString

        End Function

        ''' <summary>
        ''' アドレスチェック用文字列を返します。
        ''' </summary>
        ''' <param name="address">アドレス文字列。</param>
        ''' <returns>アドレスチェック用文字列。規定の形式でない場合は null を返す。</returns>
        Public Shared Function CheckAddressString(ByVal address As String) As String

            '正規表現設定
            Dim regexObj As New Regex("(?<A>\d{0,3})\.(?<B>\d{0,3})\.(?<C>\d{0,3})\.(?<D>\d{0,3})")

            'マッチング
            Dim matchResult As Match = regexObj.Match(address)

            '書式が指定の形式にマッチする場合
            If matchResult.Success Then

                '各値を編集して返す
                Return matchResult.Result("${A}").PadRight(3, " ") & _
                                           matchResult.Result("${B}").PadRight(3, " ") & _
                                           matchResult.Result("${C}").PadRight(3, " ") & _
                                           matchResult.Result("${D}").PadRight(3, " ")

            End If

            '指定の書式でない場合は null を返す
            Return Nothing

        End Function

        ''' <summary>
        ''' アドレス文字列の値（ドット区切り）の先頭に0が付与されている
        ''' 場合は0を削除します。
        ''' </summary>
        ''' <param name="address">整形前のアドレス文字列</param>
        ''' <returns>整形後のアドレス文字列</returns>
        Public Shared Function FixAddressString(ByVal address As String) As String

            '正規表現設定
            Dim regexObj As New Regex("(?<A>\d{1,3})\.(?<B>\d{1,3})\.(?<C>\d{1,3})\.(?<D>\d{1,3})")

            'マッチング
            Dim matchResult As Match = regexObj.Match(address)

            '書式が指定の形式にマッチする場合
            If matchResult.Success Then

                '各値を編集して返す
                Return String.Format("{0}.{1}.{2}.{3}", _
                                     Convert.ToInt32(matchResult.Result("${A}").PadRight(3, " ")), _
                                     Convert.ToInt32(matchResult.Result("${B}").PadRight(3, " ")), _
                                     Convert.ToInt32(matchResult.Result("${C}").PadRight(3, " ")), _
                                     Convert.ToInt32(matchResult.Result("${D}").PadRight(3, " ")))
            End If

            '指定の書式でない場合は入力されたアドレスを返す
            Return address

        End Function

        ''' <summary>
        ''' プライベートアドレスの形式かチェックします。
        ''' </summary>
        ''' <param name="address">プライベートアドレス</param>
        ''' <returns>形式に一致する場合は True。一致しない場合は False。</returns>
        Public Shared Function CheckPrivateSegmentAddress(ByVal address As String) As Boolean

            '正規表現設定
            Dim regexObj As New Regex("192\.168\.0{1,3}\.(?<A>\d{0,3})")

            'マッチング
            Dim matchResult As Match = regexObj.Match(address)

            Return matchResult.Success

        End Function

        ''' <summary>
        ''' IPアドレス形式チェック
        ''' </summary>
        ''' <param name="address">IPアドレス形式</param>
        ''' <returns>True:正常 False:不正</returns>
        ''' <remarks>
        ''' * 1.0.0.1 ～ 223.255.255.254 の間まで受付。
        ''' </remarks>
        Public Shared Function CheckValidIpAddress(ByVal address As String) As Boolean
            Dim calcAddressList As String()
            Dim minAddress As Integer()
            Dim maxAddress As Integer()

            Dim successfulParse As Boolean = False
            Dim calcAddress As Integer
            Dim parseAddress As System.Net.IPAddress = Nothing


            ' TryParse alone is not enough: it also accepts IPv6 text and shortened IPv4 forms
            ' such as "10.1". The family test here and the four-part count below reject those.
            successfulParse = System.Net.IPAddress.TryParse(address, parseAddress)

            If successfulParse = False OrElse parseAddress.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then
                Return False
            End If

            minAddress = New Integer() {1, 0, 0, 1}
            maxAddress = New Integer() {223, 255, 255, 254}

            calcAddressList = StringUtility.FixAddressString(address).Split(StringUtility.AddressSplitChar)
            If calcAddressList.Length <> 4 Then Return False

            For index As Integer = 0 To calcAddressList.Length - 1
                calcAddress = calcAddressList(index)

                ' 許容範囲内でない場合、処理を終了
                If calcAddress > maxAddress(index) OrElse calcAddress < minAddress(index) Then
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' サブネットマスク値チェック
        ''' </summary>
        ''' <param name="subnetMask">サブネットマスク</param>
        ''' <returns>True:正常 False:不正</returns>
        ''' <remarks>
        ''' * 全体が先頭から1、続いて0のみで構成されている場合のみ正常
        ''' </remarks>
        Public Shared Function CheckValidSubnetMask(ByVal subnetMask As String) As Boolean
            Dim bitedaddressStrings As String
            Dim fullAddress As String
            Dim zeroFound As Boolean = False
            Dim successfulParse As Boolean = False
            Dim parseAddress As System.Net.IPAddress = Nothing

            successfulParse = System.Net.IPAddress.TryParse(subnetMask, parseAddress)

            If successfulParse = False OrElse parseAddress.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then
                Return False
            End If
            ' Same four-part guard as in CheckValidIpAddress, so a mask that TryParse expands from
            ' a shortened form is rejected here.
            If StringUtility.FixAddressString(subnetMask).Split(StringUtility.AddressSplitChar).Length <> 4 Then Return False

            For Each tmpAddress In StringUtility.FixAddressString(subnetMask).Split(StringUtility.AddressSplitChar)
                ' Each part becomes 8 characters of binary from NumberUtils.IntegerToBinString,
                ' left-padded with "0", so 254 gives "11111110" and 0 gives "00000000".
                fullAddress = NumberUtils.IntegerToBinString(Convert.ToInt32(tmpAddress)).PadLeft(8, "0")

                If zeroFound AndAlso fullAddress.Contains("1") Then
                    Return False
                End If
                If fullAddress.Contains("0") Then
                    zeroFound = True
                End If

                ' 先頭の1、続く0をすべて削除
                bitedaddressStrings = fullAddress.TrimStart("1").TrimStart("0")

                If String.IsNullOrEmpty(bitedaddressStrings) = False Then
                    Return False
                End If
            Next

            Return True
        End Function
        ''' <summary>
        ''' IPアドレス,サブネットマスク,デフォルトルータの組み合わせチェック
        ''' </summary>
        ''' <param name="address">IPアドレス形式</param>
        ''' <param name="subnetMask">サブネットマスク</param>
        ''' <param name="gateway">デフォルトルータアドレス</param>
        ''' <returns>True:正常 False:不正</returns>
        ''' <remarks></remarks>
        Public Shared Function CheckValidDefaultGateway(ByVal address As String, ByVal subnetMask As String, ByVal gateway As String) As Boolean
            Dim subnetbitAddress As String
            Dim addressbytes As String
            Dim descendAddressbytes As String
            Dim bitedaddressStrings As String
            Dim subnetMaskList As String
            Dim gatewayStrings As String
            Dim successfulParse As Boolean = False
            Dim parseAddress As System.Net.IPAddress = Nothing


            ' The gateway only has to parse as IPv4 and split into four parts; unlike address, it
            ' is not held to CheckValidIpAddress's ranges for each part.
            successfulParse = System.Net.IPAddress.TryParse(gateway, parseAddress)

            If successfulParse = False OrElse parseAddress.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then
                Return False

            ElseIf StringUtility.FixAddressString(gateway).Split(StringUtility.AddressSplitChar).Length <> 4 Then
                Return False

            ElseIf Not CheckValidIpAddress(address) Then
                Return False

            ElseIf Not CheckValidSubnetMask(subnetMask) Then
                Return False
            End If

            ' The checks above must pass before the bit strings are built. A contiguous mask is
            ' what makes the trailing-zero trim below equal its prefix length.
            subnetbitAddress = String.Empty
            descendAddressbytes = String.Empty
            addressbytes = String.Empty


            ' Each of the three loops builds a 32-character bit string: subnetbitAddress from
            ' address, descendAddressbytes from subnetMask and addressbytes from gateway.
            For Each tmpAddress In StringUtility.FixAddressString(address).Split(StringUtility.AddressSplitChar)
                subnetbitAddress = subnetbitAddress & NumberUtils.IntegerToBinString(Convert.ToInt32(tmpAddress)).PadLeft(8, "0")
            Next

            For Each tmpDefaultGateway In StringUtility.FixAddressString(subnetMask).Split(StringUtility.AddressSplitChar)
                descendAddressbytes = descendAddressbytes & NumberUtils.IntegerToBinString(Convert.ToInt32(tmpDefaultGateway)).PadLeft(8, "0")
            Next

            For Each tmpGateway In StringUtility.FixAddressString(gateway).Split(StringUtility.AddressSplitChar)
                addressbytes = addressbytes & NumberUtils.IntegerToBinString(Convert.ToInt32(tmpGateway)).PadLeft(8, "0")
            Next

            bitedaddressStrings = descendAddressbytes.TrimEnd("0")

            subnetMaskList = subnetbitAddress.Substring(0, bitedaddressStrings.Length)

            gatewayStrings = addressbytes.Substring(0, bitedaddressStrings.Length)


            If subnetMaskList <> gatewayStrings Then
                Return False
            End If

            Return True



        End Function

        ''' <summary>
        ''' サブネットマスクから0が出現する位置(桁数)
        ''' </summary>
        ''' <param name="subnetMask">サブネットマスク</param>
        ''' <returns>設定できる桁数</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSubnetMaskLength(ByVal subnetMask As String) As Integer
            Dim bitAddressStrings As String
            Dim count As Integer
            Dim successflg As Boolean
            Dim bitAddressList As String()
            Dim addressCheckString As String
            Dim bitValue As Integer

            ' Nothing here validates the mask, and a part that Convert.ToInt32 cannot read throws
            ' FormatException, so callers should pass a mask that CheckValidSubnetMask accepts.
            bitAddressList = StringUtility.FixAddressString(subnetMask).Split(StringUtility.AddressSplitChar)
            count = 0
            successflg = False
            For Each bitAddressStrings In bitAddressList
                addressCheckString = NumberUtils.IntegerToBinString(Convert.ToInt32(bitAddressStrings)).PadLeft(8, "0")

                For bitValue = 0 To addressCheckString.Length - 1
                    If addressCheckString.Substring(bitValue, 1).Equals("0", StringComparison.Ordinal) Then
                        successflg = True
                        Exit For
                    End If
                    count = count + 1
                Next

                If successflg Then
                    Exit For
                End If

            Next
            Return count
        End Function

        ''' <summary>
        ''' Case-insensitive name lookup: GetMatchEnum("master", GetType(GroupTypes)) returns the
        ''' boxed value 1, the same as GroupTypes.Parent. A name that matches nothing returns
        ''' Nothing. targetTypes must be an enum type for Enum.GetNames to succeed, and a Nothing
        ''' targetName fails on the Equals call.
        ''' </summary>
        Public Shared Function GetMatchEnum(ByVal targetName As String, ByVal targetTypes As Type) As Object

            '指定されたEnumの数だけ回る
            ' Every name is compared, so each of the names that share one value matches it.
            For Each eachName As String In [Enum].GetNames(targetTypes)
                If targetName.Equals(eachName, StringComparison.InvariantCultureIgnoreCase) = True Then
                    Return [Enum].Parse(targetTypes, eachName)
                End If
            Next

            Return Nothing

        End Function

#End Region

    End Class

End Namespace
