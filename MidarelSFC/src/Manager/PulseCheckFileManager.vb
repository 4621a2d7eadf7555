' Writes pulse-check output from lists of PulseCheckEntity using two named templates.
' WritePulseResult rewrites the result file in full on every call. WritePulseHistory opens the
' history file on its first call, appending when continuing and otherwise truncating and writing a
' header, then adds one row per call. Close releases that writer so that a later call opens the
' file again. Each template area is split on "}" to size a slot array, which is filled by index
' and fed back into String.Format.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On

Imports Midarel.SFC.Entity
Imports Midarel.Entity
Imports PSC.Framework.Util
Imports PSC.Framework.Collections
Imports System.IO
Imports System.Text
Imports System.Globalization

Namespace Manager
''' <summary>パルス検査ファイルマネージャークラス</summary>
''' <remarks></remarks>
Public Class PulseCheckFileManager
    Inherits Midarel.Manager.AbstractTemplateManager

    Private _resultFilePath As String = String.Empty
    Private _historyFilePath As String = String.Empty
    ''' <summary>
    ''' True opens the history file for appending and skips its header.
    ''' </summary>
    Private _isContinue As Boolean = False
    ''' <summary>
    ''' The writer stays open between WritePulseHistory calls until Close; the history template is
    ''' loaded on open and reused for every row.
    ''' </summary>
    Private _historyFileWriter As StreamWriter : Private _historyFileTemprate As TemplateEntity
    ''' <summary>
    ''' Becomes True when OpenPulseHistory runs and False after Close; WritePulseHistory checks it
    ''' to decide whether to open the file.
    ''' </summary>
    Public Property IsHistoryRunning As Boolean = False

    Public Sub New(ByVal resultFilePath As String, ByVal isContinue As Boolean, ByVal startTime As DateTime)

        MyBase.New()
        'resultFilePath = direcotry & \PulseCheck & \PulseCheck.xls
        _resultFilePath = resultFilePath : Me._isContinue = isContinue

        Dim direcotry As String : direcotry = Path.GetDirectoryName(resultFilePath)
        'result fileを[.../PulseCheck]に書くので[.../PulseCheck/201112241053.tsv]に記録してね
        _historyFilePath = Path.Combine(direcotry, String.Format("{0:yyyyMMddHHmm}{1}", startTime, Path.GetExtension(resultFilePath)))

    End Sub

#Region "Open History"
    Private Sub OpenPulseHistory()

        'テンプレートファイルの利用
        _historyFileTemprate = Templates.GetTemplate("PulseHistoryData")
        _historyFileTemprate.Items.Sort()

        'UTF-8を使うとBOMが付与されるためBOMがつかないようにする
        Dim enc As Text.Encoding : enc = _historyFileTemprate.Encoding
        If TypeOf (_historyFileTemprate.Encoding) Is Text.UTF8Encoding Then
            'てかBOMあると本格的に面倒になるから消すしかない
            enc = New System.Text.UTF8Encoding(False)
        End If

        ' With _isContinue False the file is truncated; with True, rows are appended to an
        ' existing file of the same name.
        _historyFileWriter = New StreamWriter(_historyFilePath, _isContinue, enc)
        IsHistoryRunning = True

    End Sub

    Private Sub WritePulseHistoryHeader(ByVal collection As List(Of Entity.PulseCheckEntity))
        'ヘッダーをテンプレートファイルに書き込んでフォーマット固定
        Dim headerArea As String : headerArea = _historyFileTemprate.GetTemplateValue(FormatAreas.LABEL_AREA)
        ' Splitting on "}" only counts placeholders: N placeholders give N+1 slots, and each index
        ' is looked up in the label area.
        Dim headerareaList As String() : headerareaList = headerArea.Split("}"c)

        For index As Integer = 0 To headerareaList.Length - 1

            Dim lineFormat As FormatEntity : lineFormat = _historyFileTemprate.Items.GetFormat(FormatAreas.LABEL_AREA, index.ToString())
            ' An index without a label entry keeps its raw split text, and an entry of any other
            ' content type becomes an empty string.
            If lineFormat Is Nothing Then Continue For

            Dim splitedValues() As String : splitedValues = lineFormat.Value.Split(CChar(","))
            Dim contentType As String : contentType = splitedValues(0)
            Dim value As String = String.Empty

            Select Case True
                Case contentType.Equals("HEADERNO", StringComparison.OrdinalIgnoreCase)
                    'インターフェイスNo;チャンネルNo書くでー、No
                    For Each item As PulseCheckEntity In collection
                        ' Each item adds a tab and then its formatted InterfaceNo and ChannelNo,
                        ' so two items give tab, first, tab, second, and the text starts with a
                        ' tab.
                        value = String.Format("{0}{1}{2}", value, ControlChars.Tab, String.Format(lineFormat.SubValue(0), item.InterfaceNo, item.ChannelNo))
                    Next
                Case contentType.Equals("HEADERPULSE", StringComparison.OrdinalIgnoreCase)
                    '切替前パルス書くでー、Old
                    For Each item As PulseCheckEntity In collection
                        value = String.Format("{0}{1}{2}", value, ControlChars.Tab, String.Format(lineFormat.SubValue(0), item.ConstantPulse))
                    Next
            End Select

            headerareaList(index) = value

        Next

        'データの欠番を繋げて埋めて書き出し、空白列ならそのままTAB埋めになるので許せ
        _historyFileWriter.Write(String.Format(headerArea, headerareaList))

    End Sub

    ''' <summary>データを書き込む(ストップウォッチタイマーで時々呼ばれる)</summary>
    ''' <param name="collection">パルスエンティティコレクション</param>
    ''' <remarks></remarks>
    Public Sub WritePulseHistory(ByVal collection As List(Of PulseCheckEntity))

        If Not IsHistoryRunning Then
            ' The file is opened on the first call and again after Close; when not continuing,
            ' each such open truncates it and writes a fresh header.
            OpenPulseHistory()

            '追記モードであれば、ヘッダを書かないでデータのみ書く
            If Not _isContinue Then WritePulseHistoryHeader(collection)

        End If

        'Implement corrections and make repetition columns process.
        Dim detailArea As String : detailArea = _historyFileTemprate.GetTemplateValue(FormatAreas.OBJECT_AREA)
        Dim detailAreaList As String() : detailAreaList = detailArea.Split("}"c)
        ' A value is added only for indices that have a format entry, so placeholder {n} receives
        ' the n-th defined entry in index order, not slot n.
        Dim targetValues As New List(Of Object)

        For index As Integer = 0 To detailAreaList.Length - 1

            Dim lineFormat As FormatEntity : lineFormat = _historyFileTemprate.Items.GetFormat(FormatAreas.FORMAT_AREA, index.ToString())
            If lineFormat Is Nothing Then Continue For

            Dim splitedValues() As String : splitedValues = lineFormat.Value.Split(CChar(","))
            Dim contentType As String : contentType = splitedValues(0)
            Dim value As Object = New Object() 'いざ値が設定される時に変わるからNothing入れると上手くいかないし適当にインスタンス化

            Select Case True
                Case contentType.Equals("DATETIME", StringComparison.OrdinalIgnoreCase)
                    ' The date layout comes from the placeholder's own format string and is
                    ' rendered with invariant culture when the row is written.
                    value = DateTime.Now
                Case contentType.Equals("PULSE", StringComparison.OrdinalIgnoreCase)
                    value = String.Empty
                    For Each item As PulseCheckEntity In collection
                        ' This uses the same tab-prefixed concatenation as the header, so row
                        ' columns line up with header columns when the collection keeps the same
                        ' order.
                        value = String.Format("{0}{1}{2}", value, ControlChars.Tab, item.PulsePresentValue)
                    Next
            End Select

            targetValues.Add(value)

        Next

        _historyFileWriter.Write(String.Format(CultureInfo.InvariantCulture, detailArea, targetValues.ToArray()))

    End Sub
#End Region

    ''' <summary>
    ''' Loads PulseResultData on each call and overwrites the result file: the label area is written
    ''' verbatim, followed by one object-area block per entity.
    ''' </summary>
    Public Sub WritePulseResult(ByVal collection As List(Of PulseCheckEntity))

        'テンプレートファイルの利用
        Dim resultFileTemprate As TemplateEntity = Templates.GetTemplate("PulseResultData")
        resultFileTemprate.Items.Sort()

        'UTF-8を使うとBOMが付与されるためBOMがつかないようにする
        Dim enc As Text.Encoding : enc = resultFileTemprate.Encoding
        If TypeOf (resultFileTemprate.Encoding) Is Text.UTF8Encoding Then
            'てかBOMあると本格的に面倒になるから消すしかない
            enc = New System.Text.UTF8Encoding(False)
        End If

        Using writer As New StreamWriter(_resultFilePath, False, enc)

            'ヘッダー構築
            writer.Write(resultFileTemprate.GetTemplateValue(FormatAreas.LABEL_AREA))

            For Each pulse As Entity.PulseCheckEntity In collection

                'データ基本枠:データ部分を書き出し(改行コード、文字枠、)
                Dim detailValue As String : detailValue = resultFileTemprate.GetTemplateValue(FormatAreas.OBJECT_AREA)
                ' The area is split again for each entity because the slots are overwritten with
                ' that entity's values below.
                Dim detailValueList() As String : detailValueList = detailValue.Split(CChar("}"))

                For Index As Integer = 0 To detailValueList.Length - 1

                    'データ詳細:注昇順じゃないと値の取得順序が保証されない(階層入れろ)
                    Dim tempFormatValue As FormatEntity : tempFormatValue = resultFileTemprate.Items.GetFormat(FormatAreas.FORMAT_AREA, Index.ToString())

                    If tempFormatValue Is Nothing Then
                        '定義が無い場合はパス
                        Continue For
                    End If

                    Dim changeValue() As String = tempFormatValue.Value.Split(CChar(","))
                    Dim searchKey As String = changeValue(0)
                    ' The first comma field names a PulseCheckEntity property read by reflection;
                    ' a Nothing result is written as empty text.
                    Dim contentValue As Object = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(searchKey, pulse)

                    If contentValue Is Nothing Then
                        '定義がダメだった場合は初期化
                        contentValue = String.Empty
                    End If

                    If tempFormatValue.SubValue.Count > 0 Then
                        detailValueList(Index) = String.Format(tempFormatValue.SubValue(0), contentValue)
                    Else
                        'SubValueのデータが無い場合は直接書き込む(Defaultの場合等)
                        detailValueList(Index) = String.Format("{0}", contentValue)
                    End If
                Next

                ' Unlike the history row, slots here are positional: slot n fills placeholder {n},
                ' and a slot without an entry keeps its raw text.
                writer.Write(String.Format(detailValue, detailValueList))
            Next

        End Using

    End Sub

#Region "Close"
    ''' <summary>ファイルを閉じる</summary>
    ''' <remarks></remarks>
    Public Sub Close()

        ' In this single-line If, both Close and Dispose run only when a writer exists.
        If _historyFileWriter IsNot Nothing Then _historyFileWriter.Close() : _historyFileWriter.Dispose()
        ' After this, the next WritePulseHistory call opens the history file again.
        IsHistoryRunning = False

    End Sub
#End Region

End Class
End Namespace
