' Rewrites one field in a configuration file under a work directory, using a value read from
' another file in the same directory. WriteParameter parses a string row into AacParameter. It
' then picks how to fetch the replacement with GetFileValue according to the ChangeString
' placeholder. When a value results, FileChange rewrites each matching line of the target file.
' Both helpers resolve file names against the constructor's work directory, decode with the
' encoding named in the row, and do nothing when their file is absent.
Option Explicit On

Imports System
Imports System.IO
Imports System.Text
Imports Midarel.SFC.Entity

Namespace Manager
    ''' <summary>
    ''' AutoAlignmentコンフィグクラス
    ''' </summary>
    Public Class AacConfigManager
        ''' <summary>ワークディレクトリ</summary>
        Private _WorkDirectory As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="workDirectory">ワークディレクトリ</param>
        Public Sub New(ByVal workDirectory As String)
            _WorkDirectory = workDirectory
        End Sub

#Region " パラメータ書き込み処理 "
        ''' <summary>
        ''' パラメータ書き込み処理
        ''' </summary>
        ''' <param name="parameter">パラメータ</param>
        ''' <remarks>パラメータ書き込み処理</remarks>
        Public Sub WriteParameter(ByVal parameter() As String)

            Dim aacParameter As New AacParameter(parameter)
            ' Placeholders are matched case-insensitively. An unrecognised placeholder leaves
            ' Value as Nothing, so no file is touched.
            Select Case aacParameter.ChangeString.ToLowerInvariant
                Case "{ip}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{ip.3}"
                    aacParameter.Value = String.Empty
                    Dim temp() As String = GetFileValue(aacParameter).Split(New Char() {"."c})
                    ' With fewer than three parts, Value stays empty and the rewrite is skipped.
                    If temp.Length > 2 Then
                        For index As Integer = 0 To 2
                            aacParameter.Value &= temp(index) & "."
                        Next
                        aacParameter.Value &= "1"
                    End If
                Case "{cov_add}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{cov_uni}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{cov_trans}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{cov_conf}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{cov_pro}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{ev_add}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{ev_trans}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{resolution}"
                    Dim value As String
                    value = GetFileValue(aacParameter)
                    ' Writes "1" when the read text equals the text of TemperatureIntervals.Ten
                    ' and "0" otherwise. A missing data file therefore still yields "0", and the
                    ' target is rewritten.
                    aacParameter.Value = If(value = TemperatureIntervals.Ten.ToString, "1", "0")
                Case "{receive_udp_port}"
                    aacParameter.Value = GetFileValue(aacParameter)
                Case "{transmit_udp_port}"
                    aacParameter.Value = GetFileValue(aacParameter)
            End Select

            ' Nothing or empty means no usable value, so the target file is left as it is.
            If String.IsNullOrEmpty(aacParameter.Value) Then Exit Sub

            FileChange(aacParameter)
        End Sub
#End Region

#Region " 対象ファイルの書き換え "
        ''' <summary>
        ''' 対象ファイルの書き換え
        ''' </summary>
        ''' <param name="parameter">パラメータ</param>
        ''' <remarks>対象ファイルの書き換え</remarks>
        Private Sub FileChange(ByVal parameter As AacParameter)

            'ファイルパスの生成
            Dim filePath As String = Path.Combine(_WorkDirectory, parameter.FileName)

            ' A missing target file is silently skipped.
            If Not File.Exists(filePath) Then Return ' ファイルが存在しない

            '文字コード設定
            Dim encoding As Encoding = Encoding.GetEncoding(parameter.EncodeType)

            ' The whole file is gathered into memory first, because the same path is reopened for
            ' writing after the reader closes.
            Dim sb As New StringBuilder
            Using reader As New StreamReader(filePath, encoding)
                While reader.Peek >= 0
                    Dim line As String = reader.ReadLine()
                    ' Empty lines are skipped here and so are dropped from the rewritten file.
                    If String.IsNullOrEmpty(line) Then
                        Continue While
                    End If

                    ' Only the first occurrence on a line is used. IndexOf with a plain string
                    ' compares using the current culture.
                    Dim pos As Integer = line.IndexOf(parameter.SearchString)
                    If pos > -1 Then
                        ' For example, with the line "addr=10,20,30", search string "addr=",
                        ' separator ",", ChangeIndex 1 and Value "99": the fields are "10", "20",
                        ' "30", and the rebuilt line is "addr=10,99,30".
                        Dim wStr As String = line.Substring(pos + parameter.SearchString.Length)
                        Dim wArr() As String = wStr.Split(New Char() {parameter.Separator})
                        ' An index past the last field leaves the fields unchanged, and the line
                        ' is rebuilt as it was.
                        If wArr.Length > parameter.ChangeIndex Then
                            wArr(parameter.ChangeIndex) = parameter.Value
                        End If

                        line = line.Substring(0, pos + parameter.SearchString.Length)
                        For index As Integer = 0 To wArr.Length - 1
                            line &= wArr(index) & parameter.Separator
                        Next
                        ' Drops the separator appended after the last field by the loop.
                        line = line.Substring(0, line.Length - 1)
                    End If
                    ' Lines are joined with LF only, so a file that used CRLF comes out with LF
                    ' line ends.
                    sb.Append(line & vbLf)
                End While
            End Using

            ' Overwrites the file (append False) with the same encoding used to read it.
            Using writer As New StreamWriter(filePath, False, encoding)
                writer.Write(sb.ToString)
            End Using

        End Sub
#End Region

#Region " ファイルからデータを取得する "
        ''' <summary>
        ''' ファイルからデータを取得する
        ''' </summary>
        ''' <param name="parameter">パラメータ</param>
        ''' <returns>値</returns>
        ''' <remarks>ファイルからデータを取得する</remarks>
        Private Function GetFileValue(ByVal parameter As AacParameter) As String

            'ファイルパスの生成
            Dim filePath As String = Path.Combine(_WorkDirectory, parameter.GetDatafileName)

            ' A missing data file gives an empty value, which WriteParameter treats as "do not
            ' rewrite" except for the resolution placeholder.
            If Not File.Exists(filePath) Then Return String.Empty ' ファイルが存在しない

            '文字コード設定
            Dim encoding As Encoding = Encoding.GetEncoding(parameter.EncodeType)

            Dim value As String = String.Empty
            Using reader As New StreamReader(filePath, encoding)
                While reader.Peek >= 0
                    Dim line As String = reader.ReadLine()
                    If String.IsNullOrEmpty(line) Then
                        Continue While
                    End If

                    ' Each non-empty line is checked for the search string using an
                    ' invariant-culture comparison.
                    If line.IndexOf(parameter.GetDataSearchString, StringComparison.InvariantCulture) > -1 Then
                        Select Case parameter.ChangeString.ToUpperInvariant
                            Case "{IP}", "{IP.3}"
                                ' For the IP placeholders the value sits on the line after the
                                ' match. Reading it here means that next line is not itself
                                ' searched.
                                line = reader.ReadLine
                                If line IsNot Nothing Then
                                    value = line.Substring(parameter.GetDataPosition)
                                End If
                            Case Else
                                ' Otherwise the matching line itself is split on commas and the
                                ' field at GetDataPosition is taken. A position past the last
                                ' field throws IndexOutOfRangeException.
                                Dim data() As String = line.Split(New Char() {","c})
                                value = data(parameter.GetDataPosition)
                        End Select
                    End If

                    ' The scan stops at the first non-empty value. A match that yields an empty
                    ' value lets the search continue.
                    If Not String.IsNullOrEmpty(value) Then Exit While
                End While
            End Using

            Return value
        End Function
#End Region

    End Class

End Namespace
