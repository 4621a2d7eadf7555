' Validates the network settings of the first server setting for the WifiControl system type, and
' only when its address setting type is Manual. The IP address, subnet mask, default gateway and
' DNS checks run in that order against one sheet row taken from ServerSheets. Each failure throws
' Sheets.InadequateInputException with message 209, the row header caption and the column of the
' bad field. Optional fields whose text is empty once dots are removed are skipped, while the
' subnet mask is always required. The gateway check relies on the IP address and subnet mask,
' which is why those two are checked first.
Option Explicit On
Option Strict On

Imports Midarel.SFC.Utility

Namespace Checker
    ''' <summary>
    ''' 入力チェック（サーバ）クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ServerChecker : Inherits AbstractChecker

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets"></param>
        ''' <param name="settings"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' 入力チェック
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub InputCheck()
            Select Case MyBase.Settings.SystemType
                Case SystemTypes.WifiControl
                    InputCheckForWifiControl()
            End Select
        End Sub
        ''' <summary>
        ''' 入力チェック(リモコン)
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InputCheckForWifiControl()
            ' Only item 0 of ServerSettings is checked; any further server settings are not looked
            ' at here.
            Dim server As Midarel.Entity.ServerSetting = MyBase.Settings.ServerSettings.Item(0)

            'シート表示
            Dim serverSheets As New Sheets.ServerSheets(MyBase.Sheets, MyBase.Settings)
            ' This row index is used for every error position and row header caption below.
            Dim row As Integer = serverSheets.GetStartRowPosition()
            ' With any other address setting type none of the field checks run.
            If server.AddressSettingType = SettingMethodType.Manual Then
                CheckInputIPAddress(server, row)
                ' The subnet mask is passed as required, so an empty value fails, while the
                ' gateway and DNS may be left empty.
                CheckInputSubnetMask(server, row, True)
                CheckInputDefaultGateway(server, row, False)
                CheckInputDns(server, row, False)
            End If
        End Sub
        ''' <summary>
        ''' 入力チェック(IPアドレス)
        ''' </summary>
        ''' <param name="server">サーバ設定情報</param>
        ''' <param name="serverRow">設定する行インデックス</param>
        ''' <remarks></remarks>
        Private Overloads Sub CheckInputIPAddress(ByVal server As Midarel.Entity.ServerSetting, ByVal serverRow As Integer)
            Dim text As String = server.IPAddress
            Dim ipAddress As System.Net.IPAddress = Nothing
            ' TryParse accepts any text System.Net.IPAddress can parse, IPv6 forms included, and a
            ' failure is reported at column 2.
            If System.Net.IPAddress.TryParse(text, ipAddress) = False Then
                Throw New Sheets.InadequateInputException(Message(209, MyBase.Sheets.RowHeaders(0, serverRow).Caption, MyBase.Sheets.ColumnHeaders(2).Caption), MyBase.Sheets, 2, serverRow)
            End If
        End Sub
        ''' <summary>
        ''' 入力チェック(サブネットマスク)
        ''' </summary>
        ''' <param name="server">サーバ設定情報</param>
        ''' <param name="serverRow">設定する行インデックス</param>
        ''' <param name="requiredItem">必須項目かどうか</param>
        ''' <remarks></remarks>
        Private Overloads Sub CheckInputSubnetMask(ByVal server As Midarel.Entity.ServerSetting, ByVal serverRow As Integer, Optional ByVal requiredItem As Boolean = False)
            ' Both failure points throw ApplicationException only to reach the Catch, which turns
            ' them into one sheet error at column 3, along with any ApplicationException raised
            ' inside StringUtility.
            Try
                ' Dots are removed before the empty test, so a value made only of dots, such as
                ' "...", counts as empty and is skipped when the field is optional.
                If requiredItem = False AndAlso String.IsNullOrEmpty(server.SubnetMask.Replace(".", String.Empty)) Then
                    Exit Sub
                End If
                Dim text As String = server.SubnetMask
                Dim ipAddress As System.Net.IPAddress = Nothing
                If System.Net.IPAddress.TryParse(text, ipAddress) = False Then
                    Throw New ApplicationException
                End If
                ' Parsing alone does not prove a valid mask, so StringUtility decides that part.
                If StringUtility.CheckValidSubnetMask(server.SubnetMask) = False Then
                    Throw New ApplicationException
                End If
            Catch ex As ApplicationException
                Throw New Sheets.InadequateInputException(Message(209, MyBase.Sheets.RowHeaders(0, serverRow).Caption, MyBase.Sheets.ColumnHeaders(3).Caption), MyBase.Sheets, 3, serverRow)
            End Try
        End Sub
        ''' <summary>
        ''' 入力チェック(デフォルトゲートウェイ)
        ''' </summary>
        ''' <param name="server">サーバ設定情報</param>
        ''' <param name="serverRow">設定する行インデックス</param>
        ''' <param name="requiredItem">必須項目かどうか</param>
        ''' <remarks></remarks>
        Private Overloads Sub CheckInputDefaultGateway(ByVal server As Midarel.Entity.ServerSetting, ByVal serverRow As Integer, Optional ByVal requiredItem As Boolean = False)
            Try
                If requiredItem = False AndAlso String.IsNullOrEmpty(server.DefaultGateway.Replace(".", String.Empty)) Then
                    Exit Sub
                End If
                Dim text As String = server.DefaultGateway
                Dim ipAddress As System.Net.IPAddress = Nothing
                If System.Net.IPAddress.TryParse(text, ipAddress) = False Then
                    Throw New ApplicationException
                End If
                ' The gateway is judged together with the IP address and subnet mask, so it is
                ' checked after both of those have passed.
                If StringUtility.CheckValidDefaultGateway(server.IPAddress, server.SubnetMask, server.DefaultGateway) = False Then
                    Throw New ApplicationException
                End If
            Catch ex As ApplicationException
                Throw New Sheets.InadequateInputException(Message(209, MyBase.Sheets.RowHeaders(0, serverRow).Caption, MyBase.Sheets.ColumnHeaders(4).Caption), MyBase.Sheets, 4, serverRow)
            End Try
        End Sub

        ''' <summary>
        ''' 入力チェック(プロキシ)
        ''' </summary>
        ''' <param name="server">サーバ設定情報</param>
        ''' <param name="serverRow">設定する行インデックス</param>
        ''' <param name="requiredItem">必須項目かどうか</param>
        ''' <remarks></remarks>
        Private Overloads Sub CheckInputProxy(ByVal server As Midarel.Entity.ServerSetting, ByVal serverRow As Integer, Optional ByVal requiredItem As Boolean = False)
            ' Uses the same dot-stripping empty test as the other optional fields; the proxy is
            ' reported at column 8.
            If requiredItem = False AndAlso String.IsNullOrEmpty(server.Proxy.Replace(".", String.Empty)) Then
                Exit Sub
            End If
            '半角英数記号チェック
            If System.Text.RegularExpressions.Regex.IsMatch(server.Proxy, "[a-zA-Z0-9 -/:-@\[-\`\{-\~]+") = False Then
                ' Thrown when no run of letters, digits or the ASCII symbol ranges space to '/',
                ' ':' to '@', '[' to '`' and '{' to '~' is found in the proxy text.
                Throw New Sheets.InadequateInputException(Message(209, MyBase.Sheets.RowHeaders(0, serverRow).Caption, MyBase.Sheets.ColumnHeaders(8).Caption), MyBase.Sheets, 8, serverRow)
            End If
        End Sub
        ''' <summary>
        ''' 入力チェック(DNS)
        ''' </summary>
        ''' <param name="server">サーバ設定情報</param>
        ''' <param name="serverRow">設定する行インデックス</param>
        ''' <param name="requiredItem">必須項目かどうか</param>
        ''' <remarks></remarks>
        Private Overloads Sub CheckInputDns(ByVal server As Midarel.Entity.ServerSetting, ByVal serverRow As Integer, Optional ByVal requiredItem As Boolean = False)
            ' DNS is optional when called from InputCheckForWifiControl; a non-empty value must
            ' parse as an IP address, and errors are reported at column 9.
            If requiredItem = False AndAlso String.IsNullOrEmpty(server.Dns.Replace(".", String.Empty)) Then
                Exit Sub
            End If
            Dim text As String = server.Dns
            Dim ipAddress As System.Net.IPAddress = Nothing
            If System.Net.IPAddress.TryParse(text, ipAddress) = False Then
                Throw New Sheets.InadequateInputException(Message(209, MyBase.Sheets.RowHeaders(0, serverRow).Caption, MyBase.Sheets.ColumnHeaders(9).Caption), MyBase.Sheets, 9, serverRow)
            End If
        End Sub

    End Class
End Namespace
